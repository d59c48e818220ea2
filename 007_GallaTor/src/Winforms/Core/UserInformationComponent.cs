/*
 * A component that shows who the current user is: a display name, an icon picked by kind of user,
 * and a message box with the user's info text. With no current user, the name and the icon fall
 * back to unidentified values. It owns a Container that is disposed along with it.
 */
using System;
using System.ComponentModel;
using System.Drawing;

using GallaTor.Objets.Security;
using GallaTor.UI.Core;

namespace GallaTor.Winforms.Core
{
    [ToolboxBitmap(typeof(UserInformationComponent), "UserInformationComponent.bmp")]
    public class UserInformationComponent : BaseComponent
    {
        private IContainer _components;

        public UserInformationComponent()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            _components = new Container();
        }

        /// <summary>
        /// Casts CurrentUser to BaseUser to read the application user name, and gives the fixed "
        /// Non identifié" text when there is no user.
        /// </summary>
        public string UserName => CurrentUser != null
            ? ((BaseUser)CurrentUser).ApplicationUserName
            : " Non identifié";

        /// <summary>
        /// Icon precedence: IsVelbeTro first, then IsSpecificUser, then standard; the unidentified
        /// icon only when there is no current user.
        /// </summary>
        public Icon UserIcon => CurrentUser != null
            ? ((BaseUser)CurrentUser).IsVelbeTro
                ? CB_Winforms_Core.AdminUser
                : ((BaseUser)CurrentUser).IsSpecificUser
                    ? CB_Winforms_Core.SpecificUser
                    : CB_Winforms_Core.StandardUser
            : CB_Winforms_Core.UnidentifiedUser;

        /// <summary>
        /// Needs a current user, because UserInfoText is read without a null check.
        /// </summary>
        public void ShowMessageUserInformation()
        {
            UserMessage.MessageInformation(@"Information utilisateur", CurrentUser.UserInfoText);
        }
        #region Implementation of IDisposable

        /// <summary>
        /// The container is released only on an explicit Dispose, and always before the base class
        /// cleans up.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                _components?.Dispose();
            }

            base.Dispose(disposing);
        }

        #endregion Implementation of IDisposable
    }
}
