using GallaTor.Data;
using GallaTor.Objets.Core;
using System;

namespace GallaTor.UI.Core
{
    /// <summary>
    /// Base UI element for model.
    /// </summary>
    public abstract class BaseUIModel : PropertyTrackingObject,
        IUserInterfaceEvents, IDataProcesssingEvents
    {
        #region IUserInterfaceEvents Membres

        /// <summary>
        /// Quand le modèle requiert un refresh de l'UI
        /// </summary>
        public event EventHandler UIRefresh;

        /// <summary>
        /// Lance l'événement <see cref="IUserInterfaceEvents.UIRefresh"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="EventArgs"/> pour l'événement <see cref="IUserInterfaceEvents.UIRefresh"/>.</param>
        protected virtual void OnUIRefresh(EventArgs e)
        {
            UIRefresh?.Invoke(this, e);
        }

        /// <summary>
        /// Quand le modèle requiert de choisir dans les options (DropDownCheckItem)
        /// </summary>
        public event EventHandler<ChooseOptionsEventArgs> UIChooseOptionsUI;

        /// <summary>
        /// Lance l'événement <see cref="IUserInterfaceEvents.UIChooseOptionsUI"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="ChooseOptionsEventArgs"/> pour l'événement <see cref="IUserInterfaceEvents.UIChooseOptionsUI"/>.</param>
        protected virtual void OnUIChooseOptionsUI(ChooseOptionsEventArgs e)
        {
            UIChooseOptionsUI?.Invoke(this, e);
        }

        /// <summary>
        /// Quand le modèle requiert de choisir une imprimante.
        /// </summary>
        public event EventHandler<ChoosePrinterEventArgs> UIChoosePrinterUI;

        /// <summary>
        /// Lance l'événement <see cref="UIChoosePrinterUI"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="ChoosePrinterEventArgs"/> pour l'événement <see cref="IUserInterfaceEvents.UIChoosePrinterUI"/>.</param>
        protected virtual void OnUIChoosePrinterUI(ChoosePrinterEventArgs e)
        {
            UIChoosePrinterUI?.Invoke(this, e);
        }

        /// <summary>
        /// Quand le modèle requiert de compter les éléments à l'intérieur d'une vue sur l'UI.
        /// </summary>
        public event EventHandler UICompteElements;

        /// <summary>
        /// Lance l'événement <see cref="IUserInterfaceEvents.UICompteElements"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="EventArgs"/> pour l'événement <see cref="IUserInterfaceEvents.UICompteElements"/>.</param>
        protected virtual void OnUICompteElements(EventArgs e)
        {
            UICompteElements?.Invoke(this, e);
        }

        /// <summary>
        /// Quand le modèle requiert une initialisation du curseur par défaut de l'UI.
        /// </summary>
        public event EventHandler UICursorSetDefaut;

        /// <summary>
        /// Lance l'événement <see cref="IUserInterfaceEvents.UICursorSetDefaut"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="EventArgs"/> pour l'événement <see cref="IUserInterfaceEvents.UICursorSetDefaut"/>.</param>
        protected virtual void OnUICursorSetDefaut(EventArgs e)
        {
            UICursorSetDefaut?.Invoke(this, e);
        }

        /// <summary>
        /// Quand le modèle requiert une initialisation du curseur en mode d'attente.
        /// </summary>
        public event EventHandler UICursorSetHourglass;

        /// <summary>
        /// Lance l'événement <see cref="IUserInterfaceEvents.UICursorSetHourglass"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="EventArgs"/> pour l'événement <see cref="IUserInterfaceEvents.UICursorSetHourglass"/>.</param>
        protected virtual void OnUICursorSetHourglass(EventArgs e)
        {
            UICursorSetHourglass?.Invoke(this, e);
        }

        /// <summary>
        /// Quand le modèle requiert une initialisation d'une barre de progression.
        /// </summary>
        public event EventHandler<ProgressBarInitializeEventArgs> UIProgressBarInitialize;

        /// <summary>
        /// Lance l'événement <see cref="IUserInterfaceEvents.UIProgressBarInitialize"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="ProgressBarInitializeEventArgs"/> pour l'événement <see cref="IUserInterfaceEvents.UIProgressBarInitialize"/>.</param>
        protected virtual void OnUIProgressBarInitialize(ProgressBarInitializeEventArgs e)
        {
            UIProgressBarInitialize?.Invoke(this, e);
        }

        /// <summary>
        /// Quand le modèle requiert une réinitialisation de la barre de progression.
        /// </summary>
        public event EventHandler UIProgressBarReset;

        /// <summary>
        /// Lance l'événement <see cref="IUserInterfaceEvents.UIProgressBarReset"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="EventArgs"/> pour l'événement <see cref="IUserInterfaceEvents.UIProgressBarReset"/>.</param>
        protected virtual void OnUIProgressBarReset(EventArgs e)
        {
            UIProgressBarReset?.Invoke(this, e);
        }

        /// <summary>
        /// Quand le modèle requiert de modifier valeur d'une barre de progression.
        /// </summary>
        public event EventHandler<ProgressBarSetValueEventArgs> UIProgressBarSetValue;

        /// <summary>
        /// Lance l'événement <see cref="IUserInterfaceEvents.UIProgressBarSetValue"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="ProgressBarSetValueEventArgs"/> pour l'événement <see cref="IUserInterfaceEvents.UIProgressBarSetValue"/>.</param>
        protected virtual void OnUIProgressBarSetValue(ProgressBarSetValueEventArgs e)
        {
            UIProgressBarSetValue?.Invoke(this, e);
        }

        /// <summary>
        /// Quand le modèle requiert le reset de toutes les animations et texte dans une barre d'état.
        /// </summary>
        public event EventHandler UIResetAllStatusInfo;

        /// <summary>
        /// Lance l'événement <see cref="IUserInterfaceEvents.UIResetAllStatusInfo"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="EventArgs"/> pour l'événement <see cref="IUserInterfaceEvents.UIResetAllStatusInfo"/>.</param>
        protected virtual void OnUIResetAllStatusInfo(EventArgs e)
        {
            UIResetAllStatusInfo?.Invoke(this, e);
        }

        /// <summary>
        /// Quand le modèle requiert d'effacer le texte d'une barre d'état.
        /// </summary>
        public event EventHandler UIStatusClearInfo;

        /// <summary>
        /// Lance l'événement <see cref="IUserInterfaceEvents.UIStatusClearInfo"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="EventArgs"/> pour l'événement <see cref="IUserInterfaceEvents.UIStatusClearInfo"/>.</param>
        protected virtual void OnUIStatusClearInfo(EventArgs e)
        {
            UIStatusClearInfo?.Invoke(this, e);
        }

        /// <summary>
        /// Quand le modèle requiert de modifier le texte d'une barre d'état.
        /// </summary>
        public event EventHandler<StatusSetInfoEventArgs> UIStatusSetInfo;

        /// <summary>
        /// Lance l'événement <see cref="IUserInterfaceEvents.UIStatusSetInfo"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="StatusSetInfoEventArgs"/> pour l'événement <see cref="IUserInterfaceEvents.UIStatusSetInfo"/>.</param>
        protected virtual void OnUIStatusSetInfo(StatusSetInfoEventArgs e)
        {
            UIStatusSetInfo?.Invoke(this, e);
        }

        #endregion

        #region IDataProcesssingEvents Membres

        /// <summary>
        /// Quand une opération de chargement de données commence.
        /// </summary>
        public event EventHandler<BeginLoadDataEventArgs> BeginLoadData;

        /// <summary>
        /// Lance l'événement <see cref="BeginLoadData"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="BeginLoadDataEventArgs"/> pour l'événement <see cref="IDataProcesssingEvents.BeginLoadData"/>.</param>
        /// <remarks>IsDataLoading est activé dans cette méthode.</remarks>
        protected virtual void OnBeginLoadData(BeginLoadDataEventArgs e)
        {
            // Set before handlers run, so they already see loading in progress.
            IsDataLoading = true;
            BeginLoadData?.Invoke(this, e);
        }

        /// <summary>
        /// Quand une opération de chargement est en progrès.
        /// </summary>
        public event EventHandler<DataLoadingEventArgs> DataLoading;

        /// <summary>
        /// Lance l'événement <see cref="DataLoading"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="DataLoadingEventArgs"/> pour l'événement <see cref="IDataProcesssingEvents.DataLoading"/>.</param>
        protected virtual void OnDataLoading(DataLoadingEventArgs e)
        {
            DataLoading?.Invoke(this, e);
        }

        /// <summary>
        /// Quand une opération de chargement se termine.
        /// </summary>
        public event EventHandler<EndLoadDataEventArgs> EndLoadData;

        /// <summary>
        /// Lance l'événement <see cref="EndLoadData"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="EndLoadDataEventArgs"/> pour l'événement <see cref="IDataProcesssingEvents.EndLoadData"/>.</param>
        /// <remarks>IsDataLoading est désactivé dans cette méthode.</remarks>
        protected virtual void OnEndLoadData(EndLoadDataEventArgs e)
        {
            EndLoadData?.Invoke(this, e);
            // Cleared only after handlers run, so during EndLoadData the model still reports that
            // it is loading.
            IsDataLoading = false;
        }

        /// <summary>
        /// Quand un événement de traitement de données survient.
        /// </summary>
        public event EventHandler<DataProcessingEventArgs> DataProcessingEventOccured;

        /// <summary>
        /// Lance l'événement <see cref="DataProcessingEventOccured"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="DataProcessingEventArgs"/> pour l'événement <see cref="IDataProcesssingEvents.DataProcessingEventOccured"/>.</param>
        protected virtual void OnDataProcessingEventOccured(DataProcessingEventArgs e)
        {
            DataProcessingEventOccured?.Invoke(this, e);
        }

        /// <summary>
        /// Quand une opération d'exécution de requête commence.
        /// </summary>
        public event EventHandler<BeginExecQueryEventArgs> BeginExecQuery;

        /// <summary>
        /// Lance l'événement <see cref="BeginExecQuery"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="BeginExecQueryEventArgs"/> pour l'événement <see cref="IDataProcesssingEvents.BeginExecQuery"/>.</param>
        /// <remarks>IsExecutingQuery est activé dans cette méthode.</remarks>
        protected virtual void OnBeginExecQuery(BeginExecQueryEventArgs e)
        {
            // Set before handlers run, so they see the query as running.
            IsExecutingQuery = true;
            BeginExecQuery?.Invoke(this, e);
        }

        /// <summary>
        /// Quand une opération d'exécution de requête se termine.
        /// </summary>
        public event EventHandler<EndExecQueryEventArgs> EndExecQuery;

        /// <summary>
        /// Lance l'événement <see cref="EndExecQuery"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="EndExecQueryEventArgs"/> pour l'événement <see cref="IDataProcesssingEvents.EndExecQuery"/>.</param>
        /// <remarks>IsExecutingQuery est désactivé dans cette méthode.</remarks>
        protected virtual void OnEndExecQuery(EndExecQueryEventArgs e)
        {
            EndExecQuery?.Invoke(this, e);
            // Cleared after handlers, same order as for load data.
            IsExecutingQuery = false;
        }

        /// <summary>
        /// Quand une opération d'exécution de requête produit une erreur.
        /// </summary>
        public event EventHandler<ExecQueryErrorEventArgs> ExecQueryError;

        /// <summary>
        /// Lance l'événement <see cref="ExecQueryError"/>.
        /// </summary>
        /// <param name="e">Instance de <see cref="ExecQueryErrorEventArgs"/> pour l'événement <see cref="IDataProcesssingEvents.ExecQueryError"/>.</param>
        /// <remarks>IsExecutingQuery est désactivé dans cette méthode.</remarks>
        protected virtual void OnExecQueryError(ExecQueryErrorEventArgs e)
        {
            ExecQueryError?.Invoke(this, e);
            // An error ends the query just as EndExecQuery does, so the flag does not stay set
            // after a failure.
            IsExecutingQuery = false;
        }

        /// <summary>
        /// Détermine si le modèle exécute une requête pour récupérer des données.
        /// </summary>
        /// <value>Retourne la valeur de la propriété <see cref="IsExecutingQuery"/> du modèle.</value>  
        public bool IsExecutingQuery { get; private set; }

        /// <summary>
        /// Détermine si le modèle charge des données.
        /// </summary>
        /// <value>Retourne la valeur de la propriété <see cref="IsDataLoading"/> du modèle.</value>       
        public bool IsDataLoading { get; private set; }
        #endregion

        #region envoi de commandes/events à la vue
        #region compteelements

        /// <summary>
        /// Compte les éléments dans un datasource de l'UI.
        /// </summary>
        protected void CompteElements() => OnUICompteElements(EventArgs.Empty);
        #endregion
        #region [refresh ui]

        /// <summary>
        /// Force la rafraichissement de l'UI (complet).
        /// </summary>
        protected void RefreshUI() => OnUIRefresh(EventArgs.Empty);
        #endregion
        #region [cursors]

        /// <summary>
        /// Active le mode d'attente du curseur de la vue.
        /// </summary>
        protected void CursorSetHourglass() => OnUICursorSetHourglass(EventArgs.Empty);

        /// <summary>
        /// Désactive le mode d'attente du curseur du contrôle de la vue.
        /// </summary>
        protected void CursorSetDefaut() => OnUICursorSetDefaut(EventArgs.Empty);
        #endregion
        #region [status bar]

        /// <summary>
        /// Réinitialise tous les messages / animations de la barre d'état du contrôle de la vue.
        /// </summary>
        protected void ResetAllStatusInfo() => OnUIResetAllStatusInfo(EventArgs.Empty);


        /// <summary>
        /// Change le contenu du message de la barre d'état et l'animation.
        /// </summary>
        /// <param name="iconIndex">Index de l'icone séquence à afficher.</param>
        /// <param name="texte">Texte à afficher.</param>
        protected void StatusSetInfo(int iconIndex, string texte, params object[] args) => OnUIStatusSetInfo(new StatusSetInfoEventArgs(iconIndex, texte, true, args));

        /// <summary>
        /// Change le contenu du message de la barre d'état et l'animation.
        /// </summary>
        /// <param name="iconIndex">Index de l'icone séquence à afficher.</param>
        /// <param name="texte">Texte à afficher.</param>
        /// <param name="bDoEvents">Flag pour faire DoEvent après le changement.</param>
        protected void StatusSetInfo(int iconIndex, string texte, bool bDoEvents, params object[] args) => OnUIStatusSetInfo(new StatusSetInfoEventArgs(iconIndex, texte, bDoEvents, args));

        /// <summary>
        /// Réinitialise le texte de la barre d'état
        /// </summary>
        protected void StatusClearInfo() => OnUIStatusClearInfo(EventArgs.Empty);
        #endregion
        #region [progress bar]

        /// <summary>
        /// Initialiser la barre de progression.
        /// </summary>
        /// <param name="iMax">Valeur du maximum.</param>
        protected void ProgressBarInitialize(int iMax) => OnUIProgressBarInitialize(new ProgressBarInitializeEventArgs(iMax));

        /// <summary>
        /// Changer la valeur d'affichage de la barre de progression.
        /// </summary>
        /// <param name="iValue">Nouvelle position</param>
        protected void ProgressBarSetValue(int iValue) => OnUIProgressBarSetValue(new ProgressBarSetValueEventArgs(iValue));

        /// <summary>
        /// Réinitialiser la barre de progression (valeur actuelle - maximum).
        /// </summary>
        protected void ProgressBarReset() => OnUIProgressBarReset(EventArgs.Empty);

        #endregion


        #endregion

        /// <summary>
        /// Forwards an event from a data layer to the typed On* method so the state flags and this
        /// model's events follow it. Null arguments are ignored; a wrong EventArgs type for the
        /// event type makes the cast throw; other event types, such as DataProcessingEventOccured,
        /// are not forwarded.
        /// </summary>
        protected void HandleDataProcessingEvents(object sender, DataProcessingEventArgs e)
        {
            if (e is null || e.EventArgs is null)
                return;

            switch (e.EventType)
            {
                case DataProcessingEventType.BeginExecQuery:
                    OnBeginExecQuery((BeginExecQueryEventArgs)e.EventArgs);
                    break;
                case DataProcessingEventType.EndExecQuery:
                    OnEndExecQuery((EndExecQueryEventArgs)e.EventArgs);
                    break;
                case DataProcessingEventType.ExecQueryError:
                    OnExecQueryError((ExecQueryErrorEventArgs)e.EventArgs);
                    break;
                case DataProcessingEventType.BeginLoadData:
                    OnBeginLoadData((BeginLoadDataEventArgs)e.EventArgs);
                    break;
                case DataProcessingEventType.DataLoading:
                    OnDataLoading((DataLoadingEventArgs)e.EventArgs);
                    break;
                case DataProcessingEventType.EndLoadData:
                    OnEndLoadData((EndLoadDataEventArgs)e.EventArgs);
                    break;
            }
        }
    }
}
