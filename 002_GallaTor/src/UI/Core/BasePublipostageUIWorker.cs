using System;
using System.Runtime.CompilerServices;
using System.Diagnostics.CodeAnalysis;
using GallaTor.Objets.Core;
using GallaTor.Objets.Editions;
using GallaTor.Objets.References;
using GallaTor.Extensions;

namespace GallaTor.UI.Core
{
	/// <summary>
	/// Cette classe abstraite définit un objet en charge des échanges avec la couche UI
    /// pour l'administration des objets <see cref="IPublipostage"/>.
	/// </summary>
	public abstract class BasePublipostageUIWorker
	{
        /// <summary>
		/// Conserve une référence sur l'objet <see cref="IPublipostage"/> en 
		/// cours d'utilisation
		/// </summary>
		private IBasePublipostage _publipostage;
		/// <summary>
		/// Retourne ou fixte une référence sur l'objet <see cref="IPublipostage"/> en 
		/// cours d'utilisation
		/// </summary>
		/// <value>Objet <see cref="IPublipostage"/> en cours de manipulation par l'application</value>
        /// <remarks>
        /// Lors de l'affectation d'une nouvelle valeur, les éventuels écouteurs d'événement publipostage branchés
        /// sur l'accesseur courant seront arrêtés.
        /// </remarks>
        private IBasePublipostage Publipostage
        {
            // Synchronized locks on the instance, so swapping the mailing and moving its handlers
            // cannot interleave with a concurrent read.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _publipostage; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Unhooks the previous mailing first, so it can no longer raise events into this
                // worker or be kept alive by it.
                if (_publipostage != null)
                {
                    // The six handlers removed here must match the six added below, or an old
                    // mailing keeps calling this worker.
                    _publipostage.EditMasseLoaded -= Publipostage_EditMasseLoaded;
                    _publipostage.NoMasseData -= Publipostage_NoMasseData;
                    _publipostage.RelanceDataLoaded -= Publipostage_RelanceDataLoaded;
                    _publipostage.NoRelanceData -= Publipostage_NoRelanceData;
                    _publipostage.ReponseDataLoaded -= Publipostage_ReponseDataLoaded;
                    _publipostage.NoReponseData -= Publipostage_NoReponseData;
                }
                // Assigning null is allowed and leaves the worker with no mailing and no handlers.
                _publipostage = value;
                if (_publipostage != null)
                {
                    // Selection and "no data" messages follow automatically from these events, so
                    // the handlers must be hooked before any load runs.
                    _publipostage.EditMasseLoaded += Publipostage_EditMasseLoaded;
                    _publipostage.NoMasseData += Publipostage_NoMasseData;
                    _publipostage.RelanceDataLoaded += Publipostage_RelanceDataLoaded;
                    _publipostage.NoRelanceData += Publipostage_NoRelanceData;
                    _publipostage.ReponseDataLoaded += Publipostage_ReponseDataLoaded;
                    _publipostage.NoReponseData += Publipostage_NoReponseData;
                }
            }
        }

        /// <summary>
		/// Constructeur protégé.
		/// </summary>
		protected BasePublipostageUIWorker()
		{ }
        /// <summary>
		/// Retourne une référence sur l'objet <see cref="IBasePublipostage"/> en 
		/// cours d'utilisation
		/// </summary>
        /// <remarks>
        /// A n'utiliser qu'au sein de cette classe et des types qui en dérivent.
        /// </remarks>
        protected IBasePublipostage InternalPublipostage 
        { 
            get { return Publipostage; }
        }
        /// <summary>
        /// Retourne une référence sur l'objet <see cref="IEntityCollection"/> en cours d'utilisation
        /// </summary>
        /// <remarks>
        /// A n'utiliser qu'au sein de cette classe et des types qui en dérivent.
        /// </remarks>
        protected IEntityCollection InternalUntypedItems
        {
            // Returns null while no mailing is loaded, so callers must check for null.
            get { return Publipostage?.UntypedItems; }
        }
        /// <summary>
        /// Retourne une référence sur l'objet <see cref="IEntityCollection"/> contenant les éditions en
        /// attente de réponse, en cours d'utilisation
        /// </summary>
        /// <remarks>
        /// A n'utiliser qu'au sein de cette classe et des types qui en dérivent.
        /// </remarks>
        protected IEntityCollection InternalAttenteReponseItems
        {
            get { return Publipostage?.UntypedAttenteReponseItems; }
        }
        /// <summary>
        /// Retourne une référence sur l'objet <see cref="IEntityCollection"/> contenant les éditions à
        /// relancer, en cours d'utilisation
        /// </summary>
        /// <remarks>
        /// A n'utiliser qu'au sein de cette classe et des types qui en dérivent.
        /// </remarks>
        protected IEntityCollection InternalRelanceItems
        {
            // The member name is used exactly as the interface spells it.
            get { return Publipostage?.UntypdedRelanceItems; }
        }
        /// <summary>
		/// Crée une instance du publipostage à charger puis la correspondance
        /// entre les éditions et les objets source.
		/// </summary>
		/// <param name="modele">Modèle d'édition</param>
		/// <param name="an">Année de référence</param>
		protected void InternalLoadPublipostage(BaseModeleEdition modele,Annee an)
        {
            // Both arguments are checked before the type overload runs, so the error names this
            // method's parameter.
            if (modele == null) { throw new ArgumentNullException("modele"); }
            if (an == null) { throw new ArgumentNullException("an"); }
            // The mailing is built from the model's class type, not from the model instance.
            InternalLoadPublipostage(modele.ClassType, an);
        }
        protected void InternalLoadPublipostage(Type modeleType, Annee an)
        {
            if (modeleType == null) { throw new ArgumentNullException("modeleType"); }
            if (an == null) { throw new ArgumentNullException("an"); }
            // The type must take a year in its constructor and implement IBasePublipostage, or the
            // cast throws; assigning the property hooks the events.
            Publipostage = (IBasePublipostage)modeleType.CreateInstance(an); 
        }
        /// <summary>
        /// Remplit la collection <see cref="InternalUntypedItems"/> de données d'éditions à réimprimer
        /// </summary>
        /// <param name="editView">Structure multiple contenant les informations d'éditions à répimprimer</param>
        protected void InternalReedition(IEditHistoView editView)
        {
            // With no mailing loaded this returns quietly, before the null check on editView, so a
            // null view does not throw in that case.
            if (Publipostage == null) { return; }
            if (editView == null) { throw new ArgumentNullException("editView"); }
            Publipostage.Reedition(editView);
        }
		/// <summary>
		/// Vide les conteneurs liés à l'objet <see cref="IPublipostage"/> en cours de manipulation
		/// </summary>
        protected void InternalResetPublipostage()
        {
            // Goes through the property setter, so the event handlers are also removed from the
            // mailing being dropped.
            Publipostage = null; 
        }
		/// <summary>
		/// Lance l'opération d'édition sur la collection des informations à éditer
		/// </summary>
        protected void InternalPrint()
        {
            // Printing with no mailing loaded does nothing and raises no error.
            if (Publipostage == null) { return; }
            Publipostage.Print(); 
        }
        /// <summary>
        /// Sélectionne toutes les lignes
        /// </summary>
        protected void InternalSelectAll()
        {
            if (Publipostage == null) { return; }
            Publipostage.SelectAll();
        }
        /// <summary>
        /// Désélectionne toutes les lignes
        /// </summary>
        protected void InternalSelectNone()
        {
            if (Publipostage == null) { return; }
            Publipostage.SelectNone();
        }

        /// <summary>
        /// Prend toutes les lignes de la collection
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Publipostage_EditMasseLoaded(object sender, System.EventArgs e)
        {
            // After a bulk load every row starts selected, while reminder and reply loads start
            // with none selected.
            Publipostage.SelectAll();
        }
        /// <summary>
        /// Affiche un message expliquant qu'il n'y a pas de données
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        [SuppressMessage("Globalization", "CA1303:Do not pass literals as localized parameters")]
        private void Publipostage_NoMasseData(object sender, System.EventArgs e)
        {
            // Shows an information message only; the mailing stays loaded.
            UserMessage.MessageInformation(
                            CB_UI_Core.BasePublipostageUIWorker_Publipostage_NoMasseData_Titel,
                            CB_UI_Core.BasePublipostageUIWorker_Publipostage_NoMasseData_Message);
        }

        /// <summary>
        /// Prend aucune lignes de la collection
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Publipostage_RelanceDataLoaded(object sender, System.EventArgs e)
        {
            // Reminders start unselected, so the user picks each one before sending.
            Publipostage.SelectNone();
        }
        /// <summary>
        /// Affiche un message expliquant qu'il n'y a pas de données
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        [SuppressMessage("Globalization", "CA1303:Do not pass literals as localized parameters")]
        private void Publipostage_NoRelanceData(object sender, System.EventArgs e)
        {
            UserMessage.MessageInformation(
                            CB_UI_Core.BasePublipostageUIWorker_Publipostage_NoRelanceData_Titel,
                            CB_UI_Core.BasePublipostageUIWorker_Publipostage_NoRelanceData_Message);
        }

        /// <summary>
        /// Prend aucune lignes de la collection
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Publipostage_ReponseDataLoaded(object sender, System.EventArgs e)
        {
            // Replies also start unselected, the same as reminders.
            Publipostage.SelectNone();
        }
        /// <summary>
        /// Affiche un message expliquant qu'il n'y a pas de données
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        [SuppressMessage("Globalization", "CA1303:Do not pass literals as localized parameters")]
        private void Publipostage_NoReponseData(object sender, System.EventArgs e)
        {
            // Uses the reply-specific resource keys, even though their text may match the other
            // messages.
            UserMessage.MessageInformation(
                            CB_UI_Core.BasePublipostageUIWorker_Publipostage_NoReponseData_Titel,
                            CB_UI_Core.BasePublipostageUIWorker_Publipostage_NoReponseData_Message);
        }
    }
}
