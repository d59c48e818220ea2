using System;
using GallaTor.DesignPatterns.Mvvm.ViewModel;
using GallaTor.UI.Core;

namespace GallaTor.UI.Wpf.ViewModel
{
    /// <summary>
    /// Base for control view models that cannot touch the window status bar directly: they raise
    /// these events and a WindowViewModel that attached them relays each one to its own status bar.
    /// </summary>
    public abstract class UserControlViewModel 
    :
        SecureViewModel,
        IUIEvents<WpfStatusSetInfoEventArgs>
    {
        /// <summary>
        ///     Initialise une nouvelle instance de type <see cref="UserControlViewModel"/>
        /// </summary>
        /// <remarks>
        ///     <para>
        ///         Utilisation conseillée de ce <i>classe</i>: <br/>
        ///         Par classe il faut comprendre ou entendre également un <i>record</i>
        ///         <code>
        ///             <![CDATA[
        ///                 internal sealed class MyVM : UserControlViewModel
        ///                 {
        ///                 }
        ///             ]]>
        ///         </code>
        ///     </para>
        /// </remarks>
        protected UserControlViewModel() : base(null)
        { }

        /// <summary>
        ///     Délcenché par le ViewModel pour informer le control qu'il doit faire un reset
        ///     de sa zone status
        /// </summary>
        public event EventHandler UIResetAllStatusInfo;

        /// <summary>
        ///     Appelé pour informer le control qu'il doit faire un reset
        ///     de sa zone status
        /// </summary>
        /// <param name="e">Paramètres associés</param>
        protected virtual void OnUIResetAllStatusInfo(EventArgs e)
        {
            // The null-conditional call means nothing happens until a window has attached this
            // view model.
            UIResetAllStatusInfo?.Invoke(this, e);
        }


        /// <summary>
        ///     Déclenché par le ViewModel pour informer le control qu'il doit changer l'information dans
        ///     la zone status
        /// </summary>
        public event EventHandler<WpfStatusSetInfoEventArgs> UIStatusSetInfo;

        /// <summary>
        ///     Appelé pour informer le control qu'il doit changer l'information dans
        ///     la zone status
        /// </summary>
        /// <param name="e">Paramètres associés</param>
        protected virtual void OnUIStatusSetInfo(WpfStatusSetInfoEventArgs e)
        {
            this.UIStatusSetInfo?.Invoke(this, e);
        }

        /// <summary>
        ///     Délcenché par le ViewModel pour informer le control qu'il doit faire un reset
        ///     de la zone d'information
        /// </summary>
        public event EventHandler UIStatusClearInfo;

        /// <summary>
        ///     Appelé pour informer le control qu'il doit faire un reset
        ///     de la zone d'information
        /// </summary>
        /// <param name="e">Paramètres associés</param>
        protected virtual void OnUIStatusClearInfo(EventArgs e)
        {
            this.UIStatusClearInfo?.Invoke(this, e);
        }

        /// <summary>
        ///     Déclenché par le ViewModel pour informer le control qu'il faut préparer la zone status pour un progress
        /// </summary>
        public event EventHandler<ProgressBarInitializeEventArgs> UIProgressBarInitialize;

        /// <summary>
        ///     Appelé pour informer le control qu'il doit préparer la zone status pour un progress
        /// </summary>
        /// <param name="e">Paramètres associés</param>
        protected virtual void OnUIProgressBarInitialize(ProgressBarInitializeEventArgs e)
        {
            UIProgressBarInitialize?.Invoke(this, e);
        }

        /// <summary>
        ///     Déclenché par le ViewModel pour informer le control de modifier une donnee concernant
        ///     la progresse bar dans la zone status
        /// </summary>
        public event EventHandler<ProgressBarSetValueEventArgs> UIProgressBarSetValue;

        /// <summary>
        ///     Appelé pour informer le control de modifier une donnee concernant
        ///     la progresse bar dans la zone status
        /// </summary>
        /// <param name="e">Paramètres associés</param>
        protected virtual void OnUIProgressBarSetValue(ProgressBarSetValueEventArgs e)
        {
            UIProgressBarSetValue?.Invoke(this, e);
        }

        /// <summary>
        ///     déclenché par le ViewModel pour informer le control qu'il doit faire un reset
        ///     du progress bar dans la zone status
        /// </summary>
        public event EventHandler UIProgressBarReset;

        /// <summary>
        ///     Appelé pour informer le control qu'il doit faire un reset
        ///     du progress bar dans la zone status
        /// </summary>
        /// <param name="e">Paramètres associés</param>
        protected virtual void OnUIProgressBarReset(EventArgs e)
        {
            UIProgressBarReset?.Invoke(this, e);
        }
    }
}
