namespace GallaTor.Objets.Editions
{
    using GallaTor.Objets.Core;
    using GallaTor.UI.Core;
    using System;
    using System.IO;
    using System.Linq;
    #region BaseGroupeDocument<TEntity>
    /// <summary>
    /// Définit un groupe de documents partageant une même poupée et échangeant sur de
    /// strictement mêmes données.<para>
    /// Si une erreur fatale intervient dans le traitement d'un des documents du groupe,
    /// l'ensemble du groupe est en erreur.</para>
    /// </summary>
    /// <typeparam name="TEntity">La classe de la poupée.</typeparam>
    public abstract class BaseGroupeDocument<TEntity> : ICapaciteGroupeDocument
        where TEntity : BaseEntity
    {
        #region Enumerations
        /// <summary>
        /// Values 0 to 7 list the actions applied to the documents of a group.
        /// </summary>
        private enum DocumentAction
        {
            NonDefini = 0,
            OpenDocument = 1,
            CloseDocument = 2,
            WriteEditionInitiale = 3,
            WriteReedition = 4,
            WriteRelance = 5,
            ResetWrittenData = 6,
            Print = 7,
        }
        #endregion Enumerations

        #region Constructors
        /// <summary>
        /// Initialise une instance de <b>BaseGroupeDocument</b>.
        /// </summary>
        protected BaseGroupeDocument(SuiviBehaviour comportementSuivi)
        {
            // The identifier is new for each group instance; GroupId ties this group to the other
            // groups of the same global publipostage.
            Documents = new DocumentDictionary<TEntity>();
            GroupId = Guid.NewGuid();
            ComportementSuivi = comportementSuivi;
        }
        #endregion Constructors

        #region ICapaciteGroupeDocument members
        public abstract int CodeModele { get; }

        public abstract string Titre { get; }

        public abstract bool ShowInList { get; }

        public abstract bool HasReedition { get; }
        #endregion ICapaciteGroupeDocument members

        #region Protected properties
        /// <summary>
        /// Indique si le groupe de document est capable de réaliser un suivi de l'édition.
        /// </summary>
        protected abstract bool CanHistoriseEdition { get; }
        #endregion Protected properties

        #region Internal properties
        /// <summary>
        /// L'identifiant unique du groupe de publipostage global.
        /// Il permet d'associer ensemble les différents groupes composants le publipostage global.
        /// </summary>
        public Guid GroupId { get; private set; }

        /// <summary>
        /// La collection de publipostages gérés par le groupe.
        /// </summary>
        public DocumentDictionary<TEntity> Documents { get; private set; }

        /// <summary>
        /// Le nombre de documents contenus dans le groupe de publipostage.
        /// </summary>
        internal int NombreDocuments { get; private set; }

        /// <summary>
        /// Une collection permettant d'afficher dans une vue Zoom, la liste des publipostages contenus dans le groupe.
        /// </summary>
        internal UserCheckElementCollection UserCheckElements
        {
            get
            {
                var ret = new UserCheckElementCollection();

                // Never returns null: an empty or missing dictionary gives an empty collection.
                if (Documents == null || Documents.Count == 0)
                {
                    return ret; // on renvoie une collection vide
                }

                foreach (var doc in Documents.Values)
                {
                    ret.Add(doc.DocumentId, doc.Description);
                }
                return ret;
            }
        }

        /// <summary>
        /// Le comportement du publipostage en ce qui concerne le suivi de l'édition.
        /// </summary>
        internal SuiviBehaviour ComportementSuivi { get; private set; }
        #endregion Internal properties

        #region Protected methods
        /// <summary>
        /// Ajoute un publipostage au groupe.
        /// </summary>
        /// <param name="document">Le publipostage à ajouter.</param>
        protected void AddDocument(BaseDocument<TEntity> document)
        {
            if (document == null)
            {
                throw new ArgumentNullException(nameof(document));
            }

            // The document identifier is the key, so adding the same document twice throws and the
            // counter is not incremented.
            Documents.Add(document.DocumentId, document);
            NombreDocuments++;
        }
        #endregion Protected methods

        #region Internal methods
        /// <summary>
        /// Supprime un des documents de la collection à partir de l'identifiant unique du document.
        /// </summary>
        /// <param name="documentId">L'identifiant unique du document à supprimer.</param>
        /// <returns>True si le publipostage a été supprimé, False sinon.</returns>
        internal bool TryRemoveDocument(Guid documentId)
        {
            // The counter is only lowered when a key was really removed, keeping NombreDocuments
            // equal to Documents.Count.
            if (Documents.ContainsKey(documentId))
            {
                Documents.Remove(documentId);
                NombreDocuments--;
                return true;
            }

            return false;
        }

        /// <summary>
        /// Tente d'ouvrir les publipostage du groupe.
        /// </summary>
        /// <returns>True si tous les publipostages ont pu être ouverts, 
        /// False si au moins un des publipostages n'a pas pu être ouvert.</returns>
        internal bool OpenDocuments()
        {
            if (Documents == null)
            {
                return false;
            }

            // An empty group counts as a failure to open, not as success.
            if (Documents.Count == 0)
            {
                return false;
            }

            foreach (var document in Documents.Values)
            {
                // Stops at the first document not reaching WaitingData. Documents already opened
                // stay open, and those after it are not opened.
                document.OpenDocument();
                if (document.State != DocumentState.WaitingData)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Tente de fermer les publipostage du groupe.
        /// </summary>
        internal void CloseDocuments()
        {
            if (Documents == null)
            {
                return;
            }

            if (Documents.Count == 0)
            {
                return;
            }

            foreach (var document in Documents.Values)
            {
                // Every document is closed, with no early stop, whatever each one's state.
                document.CloseDocument();
            }
        }

        /// <summary>
        /// Ecrit les données dans le document dans le mode d'édition : EditionPonctuelle ou EditionMasse.
        /// </summary>
        /// <param name="dataEntity">Les données représentées sous forme d'entité.</param>
        /// <returns>Indique si tout est correct (True), sinon False.</returns>
        protected bool InternalWriteDataEditInitiale(TEntity dataEntity)
        {
            foreach (var document in Documents.Values)
            {
                document.WriteDataEditInitiale(dataEntity);
                // BypassPrint counts as success here. The loop stops at the first failure, so
                // later documents are not written and keep their previous state.
                if (document.State != DocumentState.PrintReady & document.State != DocumentState.BypassPrint)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Ecrit les données dans le document dans le mode d'édition : EditionPonctuelle ou EditionMasse.
        /// </summary>
        /// <param name="dataEntity">Les données représentées sous forme d'entité.</param>
        /// <returns>Indique si tout est correct (True), sinon False.</returns>
        internal bool WriteDataEditInitiale(TEntity dataEntity)
        {
            return InternalWriteDataEditInitiale(dataEntity);
        }

        /// <summary>
        /// Ecrit les données dans le document dans le mode d'édition : Reedition.
        /// </summary>
        /// <param name="dataEntity">Les données représentées sous forme d'entité.</param>
        /// <param name="editHistoView">La vue contenant les enregistrements dont on veut une réédition.</param>
        /// <returns>Indique si tout est correct (True), sinon False.</returns>
        internal bool WriteDataReedition(TEntity dataEntity, IEditHistoView editHistoView)
        {
            foreach (var document in Documents.Values)
            {
                document.WriteDataReedition(dataEntity, editHistoView);
                // Same rule as the initial edition: PrintReady or BypassPrint to continue, any
                // other state stops the group.
                if (document.State != DocumentState.PrintReady & document.State != DocumentState.BypassPrint)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Ecrit les données dans le document dans le mode d'édition : Relance.
        /// </summary>
        /// <param name="dataEntity">Les données représentées sous forme d'entité.</param>
        /// <param name="editHisto">L'entité Edition auquel la réédition est rattachée.</param>
        /// <returns>Indique si tout est correct (True), sinon False.</returns>
        internal bool WriteDataRelance(TEntity dataEntity, IEditHisto editHisto)
        {
            foreach (var document in Documents.Values)
            {
                document.WriteDataRelance(dataEntity, editHisto);
                // Same rule as the initial edition: PrintReady or BypassPrint to continue, any
                // other state stops the group.
                if (document.State != DocumentState.PrintReady & document.State != DocumentState.BypassPrint)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Efface les données écrites dans les documents de la collection.
        /// </summary>
        /// <param name="dataEntity">Les données représentées sous forme d'entité.</param>
        /// <returns>Indique si tout est correct (True), sinon False.</returns>
        protected bool InternalResetWrittenData(TEntity dataEntity)
        {
            foreach (var document in Documents.Values)
            {
                document.ResetWrittenData(dataEntity);
                // A reset is a success only if the document is back to WaitingData. An unhandled
                // reset leaves it PrintReady, which also counts as a failure.
                if (document.State != DocumentState.WaitingData)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Efface les données écrites dans les documents de la collection.
        /// </summary>
        /// <param name="dataEntity">Les données représentées sous forme d'entité.</param>
        /// <returns>Indique si tout est correct (True), sinon False.</returns>
        internal bool ResetWrittenData(TEntity dataEntity)
        {
            return InternalResetWrittenData(dataEntity);
        }

        /// <summary>
        /// Imprime les documents de la collection.
        /// </summary>
        /// <param name="imprimante">Le nom de l'imprimante cible du travail d'impression. Si nulle, l'imprimante par défaut du système est sélectionnée.</param>
        /// <returns>Retourne le nombre de documents traités par l'édition ou
        /// -1 si au moins un état du traitement des documents est fatal pour l'ensemble du groupe.</returns>
        internal int Print(string imprimante)
        {
            // Counts documents really printed; bypassed ones pass but are not counted. With 3
            // documents of which 1 is bypassed, the result is 2.
            int ret = 0;

            foreach (var document in Documents.Values)
            {
                document.Print(imprimante);
                if (document.State != DocumentState.Printed & document.State != DocumentState.PrintBypassed)
                {
                    // Stops at the first document in error; documents before it have already
                    // printed.
                    return -1;
                }

                if (document.State == DocumentState.Printed)
                {
                    ret++;
                }
            }

            return ret;
        }

        /// <summary>
        /// Copie les publipostages dans un fichier PDF.
        /// </summary>
        /// <param name="file">Le fichier PDF de destination. Si le fichier existe, il est écrasé.</param>
        /// <returns>Retourne le nombre de documents traités par l'édition ou
        /// -1 si au moins un état du traitement des documents est fatal pour l'ensemble du groupe.</returns>
        internal int SaveAsPdfFile(FileInfo file)
        {
            int ret = 0;

            foreach (var document in Documents.Values)
            {
                // With several documents, each one is saved to its own file, named after its
                // description.
                document.SaveAsPdfFile(Documents.Count > 1 ? new FileInfo(Path.ChangeExtension(file.FullName, null) + " - " + document.Description + ".pdf") : file);
                if (document.State != DocumentState.Printed & document.State != DocumentState.PrintBypassed)
                {
                    return -1;
                }

                if (document.State == DocumentState.Printed)
                {
                    ret++;
                }
            }

            return ret;
        }

        /// <summary>
        /// Transforme la valeur d'indicateur de suivi en fonction du comportement 
        /// du suivi choisi lors des différentes étapes d'édition en respectant les
        /// valeurs fixée dans ce comportement.
        /// <para>
        /// Exemple: si le shéma du publipostage impose de suivre l'édition, alors la valeur
        /// transmise est True quelquesoit son autre valeur de départ.
        /// </para>
        /// </summary>
        /// <param name="suivi">La valeur d'indicateur de suivi à transformer.</param>
        /// <returns>Retourne la valeur de l'indicateur de suivi transformée.</returns>
        private bool TransformSuivi(bool suivi)
        {
            // Any value not listed in the switch falls back to the user's choice.
            switch (ComportementSuivi)
            {
                case SuiviBehaviour.ForceFalse:
                    return false;

                case SuiviBehaviour.ForceTrue:
                    return true;

                case SuiviBehaviour.SelonChoixUtilisateur:
                    return suivi;
            }

            return suivi;
        }
        #endregion Internal methods

        #region Edition history suivi
        /// <summary>
        /// Créer un entité Edition initiale pour suivi de l'édition des documents du groupe.
        /// </summary>
        /// <param name="entity">L'entité ayant servi à l'édition.</param>
        /// <param name="modeEdition">Le mode d'édition utilisé pour l'édition.</param>
        /// <param name="suiviReponse">Pour savoir si l'on souhaite suivre les taux de réponse de cette édition.</param>
        /// <returns>True si l'entité a été liée à toutes les éditions avec succès, false si au moins une édition a échouée.</returns>
        protected bool InternalHistoriserEditionInitiale(TEntity entity, ModeEdition modeEdition, bool suiviReponse)
        {
            if (!CanHistoriseEdition)
            {
                // Si le suivi des éditions n'est pas géré pour ces documents, on sort avec succès
                return true;
            }

            if (entity == null)
            {
                throw new ArgumentNullException(nameof(entity));
            }

            // On sélectionne tous les documents éditées avec succès
            var docs = Documents.Values.Where(doc => doc.State == DocumentState.Printed);

            // On vérifie qu'au moins un document a été édité avec succès
            if (docs.Any())
            {
                // On créer l'entité Edition à partir des infos utiles contenus dans les objets Edition des documents
                var edit = CreateEditionInitiale(entity, modeEdition, TransformSuivi(suiviReponse));
                // One history record for the whole group, not one per document. It is saved only
                // if at least one document was printed; when none was, the method still reports
                // success.
                return ((IEntitySaveSupport)edit).SaveToDatabase();
            }

            return true;
        }

        internal bool HistoriserEditionInitiale(TEntity entity, ModeEdition modeEdition, bool suiviReponse)
        {
            return InternalHistoriserEditionInitiale(entity, modeEdition, suiviReponse);
        }

        protected abstract IEditHisto CreateEditionInitiale(TEntity entity, ModeEdition modeEdition, bool suiviReponse);

        /// <summary>
        /// Créer un entité Edition de relance pour suivi de l'édition des documents du groupe.
        /// </summary>
        /// <param name="edit">L'entité de l'édition ayant servi à l'édition.</param>
        /// <param name="suiviReponse">Pour savoir si l'on souhaite suivre les taux de réponse de cette édition.</param>
        /// <returns>True si l'entité a été liée à toutes les éditions avec succès, false si au moins une édition a échouée.</returns>
        internal bool HistoriserEditionRelance(IEditHisto edit, bool suiviReponse)
        {
            if (!CanHistoriseEdition)
            {
                // Si le suivi des éditions n'est pas géré pour ces documents, on sort avec succès
                return true;
            }

            // The null check comes after the capacity check, so a group without history support
            // accepts a null edition.
            if (edit == null)
            {
                throw new ArgumentNullException(nameof(edit));
            }

            // On sélectionne tous les documents éditées avec succès
            var docs = Documents.Values.Where(doc => doc.State == DocumentState.Printed);

            // On vérifie qu'au moins un document a été édité avec succès
            if (docs.Any())
            {
                // On créer l'entité Edition relance à partir des infos utiles contenus dans les objets Edition des documents
                var editRelance = CreateEditionRelance(edit, TransformSuivi(suiviReponse));
                // Same rule as the initial edition: one record for the group, saved only if at
                // least one document was printed.
                return ((IEntitySaveSupport)editRelance).SaveToDatabase();
            }

            return true;
        }

        protected abstract IEditHisto CreateEditionRelance(IEditHisto edit, bool suiviReponse);
        #endregion Edition history suivi
    }
    #endregion BaseGroupeDocument<TEntity>
}
