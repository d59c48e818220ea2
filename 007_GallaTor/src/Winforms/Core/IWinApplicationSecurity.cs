using GallaTor.Objets.Security;

namespace GallaTor.Winforms.Core
{
    /// <summary>
    /// WinForms counterpart of the application security contract, exposing the current user as a
    /// WinUser instead of a BaseUser.
    /// </summary>
    public interface IWinApplicationSecurity
    {
        /// <summary>
        ///     Retourne un indicatuer que l'utilisteur a le droit d'accéder aux fonctionalités associées
        ///     au type de droit passé en paramètre.
        /// </summary>
        /// <returns>True si l'utilisateur a le droit</returns>
        bool IsGranted(string idTypeDroit, TypeAutorisation typeAutorisation);

        /// <summary>
        ///     Fournit l'objet contenant les informations concernant l'utilisateur courant
        /// </summary>
        WinUser CurrentUser { get; }
    }
}
