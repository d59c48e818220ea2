/*
 * Abstract user built from the Windows identity of the current process. The constructor hands the
 * identity's name and authentication type to BaseUser, keeps the identity and a principal built
 * from it, and then calls Init. UserInfoText merges identity properties with BaseUser members into
 * a localized resource string.
 */
namespace GallaTor.Objets.Security
{
    using GallaTor.Extensions;
    using System;
    using System.Security.Principal;

    public abstract class WinUser : BaseUser
    {
        protected WinUser()
            : base(WindowsIdentity.GetCurrent().Name,
                   WindowsIdentity.GetCurrent().AuthenticationType)
        {
            // This is a separate GetCurrent call from the two in the base initializer. The
            // principal is built from this stored instance, so later role checks use it.
            SessionRelatedIdentity = WindowsIdentity.GetCurrent();
            SessionRelatedPrincipal = new WindowsPrincipal(SessionRelatedIdentity);
            // Init runs only after both properties are assigned.
            Init(String.Empty);
        }

        public WindowsIdentity SessionRelatedIdentity { get; private set; }
        public WindowsPrincipal SessionRelatedPrincipal { get; private set; }



        public virtual String UserInfoText
        {
            get
            {

                WindowsIdentity wi = SessionRelatedIdentity;

                // Arguments are placed by position. Indexes 0 to 5 come from the Windows identity,
                // and indexes 6 to 13 come from BaseUser members such as the machine name, domain,
                // profiles and authorizations.
                return CB_Objets_Security.WinUser_UserInfoText.ToFormatInvariant(
                                     wi.Name,
                                     wi.AuthenticationType,
                                     wi.IsGuest,
                                     wi.IsAnonymous,
                                     wi.IsAuthenticated,
                                     wi.IsSystem,
                                     MachineName,
                                     ApplicationUserName,
                                     IsSpecificUser,
                                     IsDomainUser,
                                     Domaine,
                                     NomUtilisateur,
                                     ProfilsText,
                                     AutorisationsText
                                     );
            }
        }
    }
}
