using System;

namespace GallaTor.UI.Core
{
    /// <summary>
    /// Implémenter cette interface pour toute Form qui devra recevoir les
    /// ordres d'initialisation de ProgressBar et de status bar
    /// </summary>
    public interface IUIEvents<TStatusEventArgs> where TStatusEventArgs : EventArgs
    {
        /// <summary>
        /// Event de reset de la status bar
        /// </summary>
        event EventHandler UIResetAllStatusInfo;
        /// <summary>
        /// Event de l'affichage d'information à la status bar
        /// </summary>
        event EventHandler<TStatusEventArgs> UIStatusSetInfo;
        /// <summary>
        /// Event de remise à vide de la StatusBar
        /// </summary>
        event EventHandler UIStatusClearInfo;
        /// <summary>
        /// Event d'initialisation de la ProgressBar
        /// </summary>
        event EventHandler<ProgressBarInitializeEventArgs> UIProgressBarInitialize;
        /// <summary>
        /// Event de positionnement d'une progression dans la ProgressBar
        /// </summary>
        event EventHandler<ProgressBarSetValueEventArgs> UIProgressBarSetValue;
        /// <summary>
        /// Event de la mise à vide de la ProgressBar
        /// </summary>
        event EventHandler UIProgressBarReset;
    }
}
