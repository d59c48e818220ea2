using System;
using System.Data;
using System.Linq;
using System.Runtime.Serialization;
using System.Security;
using System.Diagnostics.CodeAnalysis;
using GallaTor.Objets.Core;
using GallaTor.UI.Core;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Classe abstraite de base des objets information d'historique d'édition
    /// </summary>
    /// <threadsafety static="true" instance="false"/>
    [Serializable]
    public abstract partial class BaseEditHisto : UpdatableDataEntity, IEditHisto
    {
        [SuppressMessage("StyleCop.CSharp.MaintainabilityRules", "SA1401:FieldsMustBePrivate")]
        private string _codeExterne;
        private int _codeModele;
        private ModeEdition _modeEdition;
        private BaseEditLinkedObject _externalLink;
        private IUpdatableDataEntityCollection _suivis;
        private bool _loadedSuivis = false;
        private bool _loadingSuivisEnCours = false;
        #region Constructeurs
        /// <summary>
        /// Constructeur par défaut
        /// </summary>
        protected BaseEditHisto()
        {
            // A new history record starts in single-print mode, so the NonDefini validation check
            // does not fail by default.
            _modeEdition = ModeEdition.Ponctuelle;
        }
        /// <summary>
        /// Constructeur permettant d'alimenter l'objet à partir d'un enregistrement
        /// de structure <see cref="DataRow"/>
        /// </summary>
        /// <param name="dRow">Structure contenant les valeurs des champs qui permettent de remplir l'objet courant</param>
        /// <param name="rowPosition">Position de la ligne dans le conteneur. Si la ligne 
        /// est non référencée dans un conteneur, la valeur sera -1.</param>
        /// <exception cref="ArgumentNullException">si la valeur du paramètre dRow est null</exception>
        protected BaseEditHisto(DataRow dRow, int rowPosition) : base(dRow, rowPosition) { }
        /// <summary>
        /// Constructeur permettant de d'alimenter l'objet courant à partir d'un flux de données sérialisé
        /// </summary>
        /// <param name="info"><see cref="SerializationInfo"/> contenant le flux de sérialisation à partir duquel restaurer l'instance</param>
        /// <param name="context"><see cref="StreamingContext"/> permettant de connaître le contexte dans lequel l'instance est recréée</param>
        /// <exception cref="ArgumentNullException">si la valeur de <paramref name="info"/> en null</exception>
        /// <exception cref="SerializationException">si une erreur survient pendant le processus de désérialisation</exception>
        protected BaseEditHisto(SerializationInfo info, StreamingContext context)
            : base(info, context)
        { }
        #endregion
        #region Overidden methods
        /// <summary>
        /// Implémentation de <see cref="ISerializable"/> et méthode de désérialisation
        /// </summary>
        /// <param name="info"><see cref="SerializationInfo"/> contenant les informations requises pour sérialiser l'instance</param>
        /// <param name="context"><see cref="StreamingContext"/> contenant la source et la destination du flux sérialisé</param>
        /// <exception cref="ArgumentNullException">si la valeur du paramètre <paramref name="info"/> est null</exception>
        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }
        /// <summary>
        /// Remplit les propriétés de l'objet à partir d'un enregistrement
        /// de structure <see cref="DataRow"/>
        /// </summary>
        /// <param name="dRow">Structure contenant les valeurs des champs qui permettent de remplir l'objet courant</param>
        /// <param name="rowPosition">Position de la ligne dans le conteneur. Si la ligne 
        /// est non référencée dans un conteneur, la valeur sera -1.</param>
        protected override void FillEntityFromDataRow(DataRow dRow, int rowPosition)
        {
            // Rebuilding from a row marks the follow-ups stale, so the next Suivis access reloads
            // them.
            _loadedSuivis = false;
        }
        /// <summary>
        /// Méthode de validation des proriétés
        /// </summary>
        /// <param name="e">Structure contenant l'arrêt en cours de traitement</param>
        /// <exception cref="ArgumentNullException">si la valeur du paramètre 
        /// <paramref name="e"/> est null</exception>
        protected override void OnValidating(ValidatingEventArgs e)
        {
            if (e == null) { throw new ArgumentNullException(nameof(e)); }
            base.OnValidating(e);
            // Checks stop at the first failure, so the user sees one warning at a time.
            if (string.IsNullOrEmpty(_codeExterne))
            {
                UserMessage.MessageWarning(
                    CB_Objets_Editions.BaseEditHisto_OnValidating_SaisieIncomplete,
                    CB_Objets_Editions.BaseEditHisto_OnValidating_CodeExterne);
                e.Validated = false;
                return;
            }
            // A model code of zero counts as not set.
            if (_codeModele == 0)
            {
                UserMessage.MessageWarning(
                    CB_Objets_Editions.BaseEditHisto_OnValidating_SaisieIncomplete,
                    CB_Objets_Editions.BaseEditHisto_OnValidating_CodeModele);
                e.Validated = false;
                return;
            }
            if (_modeEdition == ModeEdition.NonDefini)
            {
                UserMessage.MessageWarning(
                    CB_Objets_Editions.BaseEditHisto_OnValidating_SaisieIncomplete,
                    CB_Objets_Editions.BaseEditHisto_OnValidating_ModeEdition);
                e.Validated = false;
                return;
            }
            // An unassigned ExternalLink counts as incomplete input.
            if (_externalLink == null || !_externalLink.Validate())
            {
                UserMessage.MessageWarning(
                    CB_Objets_Editions.BaseEditHisto_OnValidating_SaisieIncomplete,
                    CB_Objets_Editions.BaseEditHisto_OnValidating_ExternalLink);
                e.Validated = false;
                return;
            }
            // A record that is not being deleted must have at least one follow-up once they are
            // loaded; unloaded follow-ups are not checked.
            if (DataState != DataState.Deleted
                && LoadedSuivis
                && _suivis.Count == 0)
            {
                UserMessage.MessageWarning(
                    CB_Objets_Editions.BaseEditHisto_OnValidating_SaisieIncomplete,
                    CB_Objets_Editions.BaseEditHisto_OnValidating_Suivis);
                e.Validated = false;
                return;
            }
        }
        /// <summary>
        /// Supprime l'élément de la base de données.
        /// </summary>
        /// <returns><see langword="true"/> si la suppression a réussi, sinon <see langword="false"/>.</returns>
        public override bool Delete()
        {
            // The follow-ups are deleted before the record itself, and accessing Suivis loads them
            // first if needed.
            Suivis.DeleteAll();
            return base.Delete();
        }
        #endregion
        /// <summary>
        /// Retourne l'ID de l'objet contenu dans la base de données.  Cet ID correspond à la clé unique 
        /// de l'objet métier dans la base de données source.  Dans le cas d'un ID unique autoincrément, 
        /// la valeur retournée correspond à l'ID contenu dans la base de données.  Dans le cas d'une clé 
        /// unique avec plusieurs champs, cette propriété ne peut être utilisée.
        /// </summary>
        public int Id
        {
            get
            {
                // A new record with no key gives -1; a key that is not an int makes the cast
                // throw.
                if (DatabasePrimaryKeyValue != null)
                {
                    return (int)DatabasePrimaryKeyValue;
                }
                return -1;
            }
        }
        /// <summary>
        /// Identifiant du document produit
        /// </summary>
        public virtual string CodeExterne
        {
            get { return _codeExterne; }
            set
            {
                // Equals on the values means that assigning the same value raises no change
                // events.
                if (!Equals(_codeExterne, value))
                {
                    OnPropertyChanging(nameof(CodeExterne));
                    _codeExterne = value;
                    OnPropertyChanged(nameof(CodeExterne));
                }
            }
        }
        /// <summary>
        /// Identifiant unique du <see cref="Editions.BaseModeleEdition"/> fixé pour l'impression du document
        /// </summary>
        public int CodeModele
        {
            get { return _codeModele; }
            set
            {
                if (!Equals(_codeModele, value))
                {
                    OnPropertyChanging(nameof(CodeModele));
                    _codeModele = value;
                    OnPropertyChanged(nameof(CodeModele));
                }
            }
        }
        /// <summary>
        /// Retourne le <see cref="Editions.BaseModeleEdition"/> fixé pour l'impression du document
        /// </summary>
        public BaseModeleEdition Modele
        {
            get
            {
                return GiveModele(_codeModele);
            }
        }
        /// <summary>
        /// Retourne le titre de <see cref="Editions.BaseModeleEdition"/> fixé pour l'impression du document
        /// </summary>
        public string ModeleTitre
        {
            get
            {
                // Throws if GiveModele returns null for an unknown code.
                return Modele.Titre;
            }
        }
        /// <summary>
        /// Permet de préciser si le document est issu d'une édition initiale ou d'une relance
        /// </summary>
        public ModeEdition TypeEdition
        {
            get { return _modeEdition; }
            set
            {
                if (!Equals(_modeEdition, value))
                {
                    OnPropertyChanging(nameof(TypeEdition));
                    _modeEdition = value;
                    OnPropertyChanged(nameof(TypeEdition));
                }
            }
        }
        /// <summary>
        /// Retourne le libellé du type d'édition
        /// </summary>
        public string LibelleTypeEdition
        {
            get
            {
                // The label is the enum member name, not localized text.
                return _modeEdition.ToString();
            }
        }
        /// <summary>
        /// Information(s) permettant d'identifier l'origine du document produit
        /// </summary>
        public BaseEditLinkedObject ExternalLink
        {
            get { return _externalLink; }
            set
            {
                if(!Equals(_externalLink,value))
                {
                    OnPropertyChanging(nameof(ExternalLink));
                    _externalLink = value;
                    OnPropertyChanged(nameof(ExternalLink));
                }
            }
        }
        /// <summary>
        /// Retourne un booléen indiquant que l'objet courant détient la liste des suivis de l'historique d'édition courant
        /// </summary>
        public bool LoadedSuivis
        {
            get { return _loadedSuivis; }
        }
        /// <summary>
        /// Collection des suivis de l'historique d'édition courant
        /// </summary>
        public IUpdatableDataEntityCollection Suivis
        {
            get
            {
                // Loading is lazy and happens on first access; LoadRelatedSuivis must end with
                // EndLoadingSuivi, or every access loads again.
                if (!_loadedSuivis)
                {
                    LoadRelatedSuivis();
                }
                return _suivis;
            }
        }

        /// <summary>
        /// Méthode devant être appelée depuis les classes dérivées qui ouvrent
        /// une session de chargement du dépôt de données
        /// </summary>
        protected void BeginLoadingSuivi()
        {
            _loadingSuivisEnCours = true;
        }
        /// <summary>
        /// Méthode devant être appelée depuis les classes dérivées qui terminent
        /// une session de chargement du dépôt de données
        /// </summary>
        protected void EndLoadingSuivi()
        {
            _loadingSuivisEnCours = false;
            // Only the end of a load sets the loaded flag; a session that is never closed leaves
            // the follow-ups unloaded.
            _loadedSuivis = true;
        }
        /// <summary>
        /// Retourne un booléen indiquant qu'un chargement est en cours
        /// </summary>
        public bool LoadingSuiviEncours
        {
            get { return _loadingSuivisEnCours; }
        }
        /// <summary>
        /// Retourne le dernier suivi produit pour le document issu d'une édition
        /// </summary>
        public IEditHistoSuivi DernierSuivi
        {
            get
            {
                if (Suivis.Count == 0)
                {
                    return null;
                }
                // The last follow-up is taken by position, so this depends on the order the loader
                // fills the collection.
                return (IEditHistoSuivi)Suivis[Suivis.Count - 1];
            }
        }
        /// <summary>
        /// Retourne le suivi initial de l'édition du document
        /// </summary>
        /// <remarks>
        /// Pour le moment, la collection ne contient qu'un seul suivi à l'état <see cref="DataState.Detached"/>
        /// qui est issu du processus d'impression du document
        /// </remarks>
        public IEditHistoSuivi SuiviInitial
        {
            get
            {
                if (Suivis.Count == 0)
                {
                    return null;
                }
                // Index 0 is taken as the initial follow-up, so the loader must keep creation
                // order.
                return (IEditHistoSuivi) Suivis[0];
            }
        }
        /// <summary>
        /// Mutateur interne de la collection en cours de chargement par un objet issu d'un dépôt de données
        /// </summary>
        protected void InternalSetSuivis(IUpdatableDataEntityCollection value) { _suivis = value; }
        /// <summary>
        /// Apppend à la collection interne un objet suivi issu du traitement du document
        /// </summary>
        /// <param name="suivi">Objet suivi du document</param>
        public bool AddSuivi(IEditHistoSuivi suivi)
        {
            // The check is on a null collection rather than the loaded flag, so a collection set
            // through InternalSetSuivis is kept as is.
            if (_suivis == null)
            {
                LoadRelatedSuivis();
            }
            _suivis.Add(suivi);
            // Raises only PropertyChanged, with no PropertyChanging first, unlike the property
            // setters.
            OnPropertyChanged(nameof(Suivis));
            return true;
        }
        ///<summary>
        /// Retourne un objet contenant les informations de suivi du document pour un rang de relance 
        /// passé en paramètre
        ///</summary>
        ///<param name="rang">Rang de relance</param>
        public IEditHistoSuivi GetSuivi(byte rang) 
        {
            if (_suivis == null)
            {
                LoadRelatedSuivis();
            }
            // If several follow-ups share a rank, only the first is returned.
            var suiviARetourner = from IEditHistoSuivi suivi in _suivis
                              where suivi.Rang == rang
                              select suivi;
            if (!suiviARetourner.Any())
            {
                return null;
            }
            return suiviARetourner.ElementAtOrDefault(0);
        }
        ///<summary>
        /// Supprime un objet contenant les informations de suivi du document
        /// pour un rang de relance passé en paramètre
        ///</summary>
        ///<param name="rang">Rang de relance</param>
        public bool DeleteSuivi(byte rang)
        {
            if (_suivis == null)
            {
                LoadRelatedSuivis();
            }
            // Only the first follow-up with the given rank is deleted, and the change event fires
            // only if that delete succeeds.
            var suiviASupprimer = from IEditHistoSuivi suivi in _suivis
                                  where suivi.Rang == rang
                                  select suivi;
            if (suiviASupprimer.Any())
            {
                if (suiviASupprimer.ElementAtOrDefault(0).Delete())
                {
                    OnPropertyChanged(nameof(Suivis));
                    return true;
                }
                return false;
            }
            return false;
        }
        /// <summary>
        /// Méthode de récupération de la liste des suivis rattachés à l'historique d'édition courant
        /// </summary>
        protected abstract void LoadRelatedSuivis();
        /// <summary>
        /// Méthode abstraite permettant de retourner les informations du modèle utilisé pour imprimer le document
        /// </summary>
        /// <param name="idModele">Identifiant du modèle utilisé pour imprimer le document</param>
        protected abstract BaseModeleEdition GiveModele(int idModele);
    }
}
