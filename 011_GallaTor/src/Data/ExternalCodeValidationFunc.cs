/*
 * Delegate for a parameterless check that returns true or false.
 */
namespace GallaTor.Data
{
    public delegate bool ExternalCodeValidationFunc();
}
