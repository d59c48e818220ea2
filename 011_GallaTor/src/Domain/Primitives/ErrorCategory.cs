/*
 * Error classification; Undefinied is zero and thus the default value.
 */
namespace GallaTor.Domain.Primitives
{
    public enum ErrorCategory
    {
        Undefinied = 0,
        NullValue,
        AppError,
        ValidationError
    }
}
