using System;

namespace GallaTor.UI.Core
{
    /// <summary>
    /// Interface implémentant tous les events nécessaires à la création d'une
    /// user interface, y compris pour les tests
    /// </summary>
    public interface IUserInterfaceEvents
    {
        /// <summary>
        /// Rafraichir l'ensemble de l'interface
        /// </summary>
        event EventHandler UIRefresh;
        /// <summary>
        /// Le curseur doit repasser en sablier
        /// </summary>
        event EventHandler UICursorSetHourglass;
        /// <summary>
        /// Le curseur doit repasser en mode défaut (flèche ou main)
        /// </summary>
        event EventHandler UICursorSetDefaut;
        /// <summary>
        /// Event pour le calcul des éléments de la vue active
        /// </summary>
        event EventHandler UICompteElements;
        /// <summary>
        /// Reset de la status bar
        /// </summary>
        event EventHandler UIResetAllStatusInfo;
        /// <summary>
        /// Event de l'affichage d'information à la status bar
        /// </summary>
        event EventHandler<StatusSetInfoEventArgs> UIStatusSetInfo;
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
        /// <summary>
        /// Event d'appel de l'interface pour permettre à l'utilisateur de
        /// choisir une autre imprimante
        /// </summary>
        event EventHandler<ChoosePrinterEventArgs> UIChoosePrinterUI;
        /// <summary>
        /// Event d'appel de l'interface pour proposer les options fournies
        /// </summary>
        event EventHandler<ChooseOptionsEventArgs> UIChooseOptionsUI;
    }
}
