/*
 * Contract exposing the current user and whether a right type grants an authorization type.
 */
namespace GallaTor.Objets.Security
{
    public interface IApplicationSecurity
    {
        BaseUser CurrentUser { get; }
        bool IsGranted(string idTypeDroit, TypeAutorisation typeAutorisation);
    }
}
