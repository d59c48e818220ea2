/*
 * Tracks the editing lifecycle of a database-backed entity on top of DataEntity, using a DataState
 * (Added, Modified, Deleted, Unchanged) and an UpdateState that says whether a save is still
 * pending. Property-change hooks move the entity to Modified through EvaluateDataState, except for
 * a few housekeeping properties and for changes raised through the "keep datastate" helpers.
 * SaveToDatabase snapshots the state, opens a transaction if none is running, validates, maps the
 * state to a mode "I", "U" or "D" and calls the subclass's InternalSaveEntityToDatabase. The
 * subclass is expected to report its query result back through ProcessEntityWithUpdateResults so
 * UpdateState reaches UpdateOk. Any failure restores the snapshot and rolls back a transaction
 * this entity opened.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Runtime.Serialization;
using GallaTor.Data;
using GallaTor.Extensions;
using GallaTor.FastSerializer;
using GallaTor.UI.Core;

namespace GallaTor.Objets.Core{
    /// <summary>
    /// Derived entities supply the DBWorker that runs their commands and the
    /// InternalSaveEntityToDatabase that turns a mode letter into actual statements.
    /// </summary>
    [Serializable]
    public abstract class UpdatableDataEntity : DataEntity, IUpdatableDataEntity{
        // IDataEntity à implémenter pour toutes les entités implémentées sur la base de cette intermédiaire
        //Déjà fait dans DataEntity
        //IEntity, IReloadableEntity

        //Flags Internes sur les évenements
        private bool _skipDataStateEvaluation = false;
        /// <summary>
        /// OnPropertyChangingWithoutDatastateCheck raises this flag only for the length of its
        /// call. _skipDataStateEvaluation above plays the same role for
        /// OnPropertyChangedWithKeepDatastate, and while it is set AfterPropertyChanged does not
        /// call EvaluateDataState.
        /// </summary>
        private bool _ignoreDataStateCheck = false;

        //Identifiant de la dernière transaction démarrée
        private Guid _transGuid;

        //Flags de gestions du readOnly
        private bool _readOnly = false;

        //Flags de gestions de datastate
        private DataState _dataState;
        /// <summary>
        /// While true, EvaluateDataState returns at once, so edits no longer change DataState.
        /// Direct SetDataState calls from saving and reloading still go through.
        /// </summary>
        private bool _dataStateLocked = false;
        /// <summary>
        /// Key handed out by LockDateStateValue; only this exact value can release the lock, and it
        /// is Guid.Empty whenever no lock is held.
        /// </summary>
        private Guid _dataStateLockGuid;
        /// <summary>
        /// Drives IsDirty: WaitingForUpdate and UpdateError mean a save is needed, while
        /// NoUpdateNeeded and UpdateOk mean it is not.
        /// </summary>
        private UpdateState _updateState;
        /// <summary>
        /// True only while ProcessDatabaseUpdateResult is applying a database result, so list
        /// listeners can tell sync-driven changes from user edits.
        /// </summary>
        private bool _isProcessingDataMajSync = false;

        //Flags de gestions de la sauvegarde de l'entité
        private bool _isDataSaving;

        //Flags de gestions des validations
        private bool _isAllowedAjout = true;
        /// <summary>
        /// Raw permission flags; the public IsAllowed properties also take _readOnly into account,
        /// but CheckAutorisationWhileValidation reads these fields directly.
        /// </summary>
        private bool _isAllowedModification = true;
        private bool _isAllowedSuppression = true;

        //Propriété d'accès au datacontoller 
        protected abstract DBWorker UpdateDataWorker { get; }

        //Méthode de sauvegarde spécifique à appeler pour chaque entité
        protected abstract bool InternalSaveEntityToDatabase(string mode);

        #region Serialisable Object & Ancestors

        /// <summary>
        /// Only forwards to the base; this class assigns none of its fields here.
        /// </summary>
        protected UpdatableDataEntity(SerializationInfo info, StreamingContext context)
            : base(info, context){
        }

        [System.Security.SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context){
            base.GetObjectData(info, context);
        }

        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context){
            if (writer == null){
                throw new ArgumentNullException("writer");
            }
            // The base data goes first, so on the stream this class's fields always follow the
            // base's fields.
            base.InternalSerializeOwnedData(writer, context);

            // These eleven values must be written in the same order that
            // InternalDeserializeOwnedData reads them back, with enums stored as ints. _transGuid
            // and _isDataSaving are not written, so a deserialized copy starts with both at their
            // defaults.
            writer.WriteOptimized((int)_dataState);
            writer.WriteOptimized((int)_updateState);
            writer.Write(_dataStateLocked);
            writer.Write(_dataStateLockGuid);
            writer.Write(_isProcessingDataMajSync);
            writer.Write(_skipDataStateEvaluation);
            writer.Write(_ignoreDataStateCheck);
            writer.Write(_isAllowedAjout);
            writer.Write(_isAllowedModification);
            writer.Write(_isAllowedSuppression);
            writer.Write(_readOnly);
        }

        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context){
            if (reader == null){
                throw new ArgumentNullException("reader");
            }
            base.InternalDeserializeOwnedData(reader, context);

            // Same order as the writes; the ints are cast back to the enums without any range
            // check.
            _dataState = (DataState)reader.ReadOptimizedInt32();
            _updateState = (UpdateState)reader.ReadOptimizedInt32();
            _dataStateLocked = reader.ReadBoolean();
            _dataStateLockGuid = reader.ReadGuid();
            _isProcessingDataMajSync = reader.ReadBoolean();
            _skipDataStateEvaluation = reader.ReadBoolean();
            _ignoreDataStateCheck = reader.ReadBoolean();
            _isAllowedAjout = reader.ReadBoolean();
            _isAllowedModification = reader.ReadBoolean();
            _isAllowedSuppression = reader.ReadBoolean();
            _readOnly = reader.ReadBoolean();
        }

        #endregion Serialisable Object & Ancestors

        #region Classic members

        //Constructeur d'entité vide
        protected UpdatableDataEntity() : base(){ //Appel le constructeur Dataentity()
            // A new entity starts as Added and WaitingForUpdate, so IsDirty is true and its first
            // save runs in mode "I".
            _dataState = DataState.Added;
            _updateState = UpdateState.WaitingForUpdate;
            _dataStateLockGuid = Guid.Empty;
            _isAllowedAjout = true;
            _isAllowedModification = true;
            _isAllowedSuppression = true;
        }

        //Constructeur standard, à appeler en base de toutes les classes derivées d'UpdatableDataEntity
        protected UpdatableDataEntity(DataRow dRow, Int32 rowPosition)
            : base(dRow, rowPosition){//Appel le constructeur Dataentity(dRow, rowPosition)
        }

        //Constructeur standard, à appeler en base de toutes les classes derivées d'UpdatableDataEntity
        protected UpdatableDataEntity(DataRow dRow, Int32 rowPosition, Boolean bNoDatastateChangeToPersistant)
            : base(dRow, rowPosition, bNoDatastateChangeToPersistant){//Appel le constructeur Dataentity(dRow, rowPosition, bNoDatastateChangeToPersistant)
        }

        #endregion Classic members

        #region Flags Internes sur les évenements

        protected override void BeforePropertyChanging(string propName){
            base.BeforePropertyChanging(propName);

            if (!_ignoreDataStateCheck){
                switch (propName){
                    case "RaisePropertyChangeEvents": // IMPORTANT : permet d'avoir la gestion des message d'updates (de NotifyMenuItemWithJsallUpdates)
                    case "Parent":
                    case "IsDataLoading":
                    case "IsDataReloading":
                        return;//pas de traitement pour ces modif
                }
            }
        }
        protected void OnPropertyChangingWithoutDatastateCheck(params string[] propName){
            _ignoreDataStateCheck = true;
            this.OnPropertyChanging(propName);
            _ignoreDataStateCheck = false;
        }

        /// <summary>
        /// Any other notified property, for example a business field set on a persistent Unchanged
        /// entity, calls EvaluateDataState(Modified, false) and the entity ends up Modified and
        /// WaitingForUpdate. On a new entity the same change keeps it Added.
        /// </summary>
        protected override void AfterPropertyChanged(string propName){
            base.AfterPropertyChanged(propName);

            if (!_skipDataStateEvaluation){
                switch (propName){
                    case "RaisePropertyChangeEvents": // IMPORTANT : permet d'avoir la gestion des message d'updates (de NotifyMenuItemWithJsallUpdates)
                    case "Parent":
                    case "Selected":
                    case "IsDataLoading":
                    case "IsDataReloading":
                        return;//pas de traitement pour ces modif
                }
                this.EvaluateDataState(DataState.Modified, false);
            }
        }
        /// <summary>
        /// Used for bookkeeping properties such as DataState, IsDirty and IsDataSaving, so that
        /// reporting them does not loop back into EvaluateDataState and mark the entity Modified.
        /// </summary>
        protected void OnPropertyChangedWithKeepDatastate(params string[] propName){
            _skipDataStateEvaluation = true;
            this.OnPropertyChanged(propName);
            _skipDataStateEvaluation = false;
        }

        #endregion Flags Internes sur les évenements

        #region Gestion des requetes en sauvegarde

        //Encapsulation pour les différents types de paramètres
        protected virtual object FillParameter(String valeur){
            // Each overload returns its argument boxed as object. Overriding one of them changes
            // how that type becomes a parameter value for every caller in the derived entity.
            return valeur;
        }
        protected virtual object FillParameter(Boolean valeur){
            return valeur;
        }
        protected virtual object FillParameter(Byte valeur){
            return valeur;
        }
        protected virtual object FillParameter(Int32 valeur){
            return valeur;
        }
        protected virtual object FillParameter(Int64 valeur){
            return valeur;
        }
        protected virtual object FillParameter(Single valeur){
            return valeur;
        }
        protected virtual object FillParameter(Double valeur){
            return valeur;
        }
        protected virtual object FillParameter(Decimal valeur){
            return valeur;
        }
        protected virtual object FillParameter(DateTime valeur){
            return valeur;
        }

        #endregion Gestion des requetes en sauvegarde

        #region Gestion de transaction

        protected String ChaineConnexion{
            // Passes straight through to UpdateDataWorker.
            get { return UpdateDataWorker.ChaineConnexion; }
            set { UpdateDataWorker.ChaineConnexion = value; }
        }
        protected Boolean IsTransactionRunning{
            // False when there is no worker, so callers never need a null check of their own.
            get { return UpdateDataWorker != null && UpdateDataWorker.IsTransactionRunning; }
        }
        protected void BeginTransaction(){
            // Defaults to ReadCommitted with logging off.
            BeginTransaction(IsolationLevel.ReadCommitted, false);
        }
        protected void BeginTransaction(IsolationLevel eLevelIsolation){
            BeginTransaction(eLevelIsolation, false);
        }
        protected void BeginTransaction(IsolationLevel eLevelIsolation, Boolean bLogger){
            // Opens a transaction only when the worker has none running. In the other case
            // _transGuid keeps its earlier value, and a later Commit or Rollback from this entity
            // passes that older id.
            if (UpdateDataWorker != null && !UpdateDataWorker.IsTransactionRunning){
                _transGuid = UpdateDataWorker.BeginTransaction(eLevelIsolation, bLogger);
            }
        }
        protected void CommitTransaction(){
            // Acts only if the worker reports a running transaction, and passes the id recorded
            // when this entity last began one; otherwise it does nothing.
            if (UpdateDataWorker != null && UpdateDataWorker.IsTransactionRunning){
                UpdateDataWorker.CommitTransaction(_transGuid);
            }
        }
        protected void RollbackTransaction(){
            if (UpdateDataWorker != null && UpdateDataWorker.IsTransactionRunning){
                UpdateDataWorker.RollbackTransaction(_transGuid);
            }
        }

        #endregion Gestion de transaction

        #region Gestion de requetes non query avec erreurs

        protected QueryResult ExecuteNonQuery(CommandType eCommandType, String sCommandText, params DbParameter[] oCommandParameters){
            // The ExecuteNonQuery and ExecuteNonQueryNotTransactionnal overloads each forward to
            // the method of the same name on UpdateDataWorker and return its QueryResult
            // unchanged.
            return UpdateDataWorker.ExecuteNonQuery(eCommandType, sCommandText, oCommandParameters);
        }
        protected QueryResult ExecuteNonQuery(CommandType eCommandType, String sCommandText, Int32 iTimeout, params DbParameter[] oCommandParameters){
            return UpdateDataWorker.ExecuteNonQuery(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }
        protected QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, String sCommandText, params DbParameter[] oCommandParameters){
            return UpdateDataWorker.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, oCommandParameters);
        }
        protected QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, String sCommandText, Int32 iTimeout, params DbParameter[] oCommandParameters){
            return UpdateDataWorker.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }
        protected QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, 
                                                        CommandType eCommandType,
                                                        String sCommandText,
                                                        params DbParameter[] oCommandParameters){
            // These overloads also pass the DataProcessingEventArgs handler through to the worker.
            return UpdateDataWorker.ExecuteNonQuery(handler, eCommandType, sCommandText, oCommandParameters);
        }
        protected QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler,
                                                        CommandType eCommandType, 
                                                        String sCommandText, 
                                                        Int32 iTimeout,
                                                        params DbParameter[] oCommandParameters){
            return UpdateDataWorker.ExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }
        protected QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler,
                                                        CommandType eCommandType,
                                                        String sCommandText,
                                                        params DbParameter[] oCommandParameters){
            return UpdateDataWorker.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, oCommandParameters);
        }
        protected QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler,
                                                        CommandType eCommandType,
                                                        String sCommandText,
                                                        Int32 iTimeout,
                                                        params DbParameter[] oCommandParameters){
            return UpdateDataWorker.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        #endregion Gestion de requetes non query avec erreurs

        #region Reload

        protected override Boolean ReloadCheck(bool bShowWarning){
            // An Added entity has no database row to reload from, so it refuses and can warn with
            // the type's full name; in every other state the base decides.
            if (_dataState == DataState.Added){
                if (bShowWarning){
                    UserMessage.MessageWarning(CB_Objets_Core.DataEntity_ReloadCheck_Warn_Titel,
                                               CB_Objets_Core.UpdatableDataEntity_ReloadCheck_Warn_Message,
                                               GetType().FullName);
                }
                return false;
            }
            return base.ReloadCheck(bShowWarning);
        }
        /// <summary>
        /// Marks the entity as in step with the database (NoUpdateNeeded, then Unchanged). It calls
        /// the setters directly instead of EvaluateDataState, so the loading, lock and Deleted
        /// guards do not apply here. ProcessDatabaseUpdateResult also calls it after a successful
        /// insert or update.
        /// </summary>
        protected internal override void SetPersistentDataLoaded(){ //Appellé quand les colonnes réelles de l'objet (colonnes cohérantes avec la base de donnée) sont chargées
            base.SetPersistentDataLoaded();
            SetUpdateState(UpdateState.NoUpdateNeeded);
            SetDataState(DataState.Unchanged);
        }

        #endregion Reload

        #region ReadOnly

        /// <summary>
        /// Définit si l'Objet est réellement en lecture seule ou non : interdit la mise à jour (mais pas le rechargement des données)
        /// </summary>
        public override Boolean IsReadOnly{
            // Only SetReadOnly changes this flag; while it is true, every IsAllowed property
            // returns false.
            get { return _readOnly; }
        }

        #endregion ReadOnly

        #region Data State

        public event EventHandler<DataStateChangedEventArgs> DataStateChanged;

        //Méthode de déclenchement des évenements dériavées : permet d'avoir un registre en temps réel des modifs dans l'applications (vision de la modif par les controlles)
        protected virtual void OnDataStateChanged(DataStateChangedEventArgs e){
            // When nobody is subscribed, the state change is still applied but no one is told
            // about it.
            if (DataStateChanged != null){
                DataStateChanged(this, e);
            }
        }

        [Browsable(true)]
        public virtual DataState DataState{
            get { return _dataState; }
        }

        //Change l'état de la donnée (Workflow interne de vérification/contrôle)
        private void EvaluateDataState(DataState newState, bool isUndeleting){
            // The guards run in this order: data loading, then the lock, then an existing Deleted
            // state. The Deleted guard is passed only when Undelete asks for it with isUndeleting.
            if (IsDataLoading){ //Lorsque l'entité est chargée avec des données depuis la base de données, pas de changement après chargement.
                return;
            }
            if (_dataStateLocked){//Lorsque l'entité est verrouillée, pas de changement
                return;
            }
            if (!isUndeleting && _dataState == DataState.Deleted){//Lorsque l'entité est supprimée, pas de changement si on veut pas dé-supprimé
                return;
            }

            // A persistent entity accepts only Modified and Deleted requests, both with
            // WaitingForUpdate. Requests for Unchanged or Added are ignored, so a row read from
            // the database can never turn back into an insert.
            if (this.EstPersistant){//Entité produit par la base de données
                switch (newState){
                    case DataState.Unchanged:
                        return;//Pas de changement de statut
                    case DataState.Added:
                        return;
                    case DataState.Modified:
                        this.SetUpdateState(UpdateState.WaitingForUpdate);//Mise à jour de l'état de la synchro
                        this.SetDataState(DataState.Modified);//Mise à jour de l'état de la donnée
                        break;
                    case DataState.Deleted:
                        this.SetUpdateState(UpdateState.WaitingForUpdate);
                        this.SetDataState(DataState.Deleted);
                        break;
                    default:
                        return;//il y a rien
                }
            }else{//entité fraichement créée/entité non persistée par la base de donnée
                // A non-persistent entity going to Deleted gets NoUpdateNeeded: there is no row to
                // remove, IsDirty becomes false, and SaveToDatabase returns true without doing any
                // work. Any other request, including Modified, leaves or returns it to Added with
                // WaitingForUpdate.
                switch (newState){
                    case DataState.Deleted:
                        this.SetUpdateState(UpdateState.NoUpdateNeeded);
                        this.SetDataState(DataState.Deleted);
                        break;
                    default:
                        this.SetUpdateState(UpdateState.WaitingForUpdate);
                        this.SetDataState(DataState.Added);
                        break;
                }
            }
        }
        //Permet de mettre à jour l'état témoin d'avec les actions externes (sauvegardes)
        private void SetDataState(DataState state){
            // Setting the same value again raises no events.
            if (_dataState == state){
                return;
            }
            OnPropertyChangingWithoutDatastateCheck("DataState");
            // The arguments are built before the field is assigned so they capture the old state.
            // The changed notification goes through the keep-datastate helper, otherwise
            // AfterPropertyChanged would call EvaluateDataState again.
            DataStateChangedEventArgs e = new DataStateChangedEventArgs(_dataState, state);
            _dataState = state;
            OnPropertyChangedWithKeepDatastate("DataState");
            OnDataStateChanged(e);
        }

        [Browsable(false)]
        public bool DataStateIsLocked{
            get { return _dataStateLocked; }
        }

        public Guid LockDateStateValue(){
            // The lock is granted only when none is held. For example, the first call returns key
            // G and a second call returns Guid.Empty, so the second caller gets nothing it could
            // later unlock with. The DataStateIsLocked notification fires before the key is
            // generated.
            if (!_dataStateLocked & _dataStateLockGuid == Guid.Empty){
                OnPropertyChangingWithoutDatastateCheck("DataStateIsLocked");
                _dataStateLocked = true;
                OnPropertyChangedWithKeepDatastate("DataStateIsLocked");
                _dataStateLockGuid = Guid.NewGuid();
                return _dataStateLockGuid;
            }
            return Guid.Empty;
        }
        public void UnlockDataStateValue(Guid lockkey){
            // Guid.Empty and any key other than the stored one are ignored silently, leaving the
            // lock in place.
            if (lockkey == Guid.Empty){
                return;
            }
            if (_dataStateLocked & _dataStateLockGuid == lockkey){
                OnPropertyChangingWithoutDatastateCheck("DataStateIsLocked");
                _dataStateLocked = false;
                OnPropertyChangedWithKeepDatastate("DataStateIsLocked");
                _dataStateLockGuid = Guid.Empty;
            }
        }

        #endregion Data State

        #region Db statut

        [Browsable(false)]
        internal UpdateState UpdateState{
            get { return _updateState; }
        }

        private void SetUpdateState(UpdateState state){
            if (_updateState != state){
                // The change is announced as "IsDirty" because that property is derived from
                // UpdateState; no "UpdateState" notification is raised.
                OnPropertyChangingWithoutDatastateCheck("IsDirty");
                _updateState = state;
                OnPropertyChangedWithKeepDatastate("IsDirty");
            }
        }

        internal bool IsProcessingDataMajSync{
            get { return _isProcessingDataMajSync; }
        }

        protected void ProcessDatabaseUpdateResult(bool bUpdateOk, object databasePrimaryKeyValue){
            // Acts only while a save is pending, so a second report of the same save is ignored.
            // The new key is stored only on success and only for an Added entity, before the state
            // is settled by the inner overload.
            if (_updateState != UpdateState.WaitingForUpdate){
                return;
            }
            _isProcessingDataMajSync = true;
            if (bUpdateOk & databasePrimaryKeyValue != null & this.DataState == DataState.Added){
                SetObjectDatabasePrimaryKeyValue(databasePrimaryKeyValue, true);
            }
            ProcessDatabaseUpdateResult(bUpdateOk);
            _isProcessingDataMajSync = false;
        }
        protected void ProcessDatabaseUpdateResult(bool bUpdateOk){
            // On success a non-deleted entity goes through SetPersistentDataLoaded
            // (NoUpdateNeeded, Unchanged), and then the field is overwritten to UpdateOk without a
            // notification. A deleted entity stays Deleted with UpdateOk. On failure UpdateError
            // keeps IsDirty true. SaveToDatabase checks for UpdateOk afterwards.
            if (_updateState != UpdateState.WaitingForUpdate){
                return;
            }
            _isProcessingDataMajSync = true;
            if (bUpdateOk){
                if (_dataState != DataState.Deleted){
                    SetPersistentDataLoaded();
                }
                _updateState = UpdateState.UpdateOk;
            }else{
                _updateState = UpdateState.UpdateError;
            }
            _isProcessingDataMajSync = false;
        }

        protected static Boolean GetElementIsProcessingMajSync(ListChangedEventArgs e){
            // Returns false for null or for any arguments that are not EntityListChangedEventArgs.
            EntityListChangedEventArgs oArgs = e as EntityListChangedEventArgs;
            return oArgs != null && oArgs.ElementIsProcessingDataMajSync;
        }

        #endregion Db statut

        #region Sauvegarde de l'entité

        [Browsable(false)]
        public bool IsDataSaving{
            // True from OnDataSaving until OnDataSaved or OnDataSaveError.
            get { return _isDataSaving; }
        }

        public event EventHandler<UpdatableDataEntityEventArgs> DataSaving;

        protected virtual void OnDataSaving(UpdatableDataEntityEventArgs e){
            // The flag is raised before the DataSaving handlers run, so they already see
            // IsDataSaving as true.
            OnPropertyChangingWithoutDatastateCheck("IsDataSaving");
            _isDataSaving = true;
            OnPropertyChangedWithKeepDatastate("IsDataSaving");
            if (DataSaving != null){
                DataSaving(this, e);
            }
        }

        public event EventHandler<UpdatableDataEntityEventArgs> DataSaved;

        protected virtual void OnDataSaved(UpdatableDataEntityEventArgs e){
            OnPropertyChangingWithoutDatastateCheck("IsDataSaving");
            _isDataSaving = false;
            OnPropertyChangedWithKeepDatastate("IsDataSaving");
            if (DataSaved != null){
                DataSaved(this, e);
            }
        }

        public event EventHandler<UpdatableDataEntityEventArgs> DataSaveError;

        protected virtual void OnDataSaveError(UpdatableDataEntityEventArgs e){
            OnPropertyChangingWithoutDatastateCheck("IsDataSaving");
            _isDataSaving = false;
            OnPropertyChangedWithKeepDatastate("IsDataSaving");
            if (DataSaveError != null){
                DataSaveError(this, e);
            }
        }

        [Browsable(false)]
        public virtual bool IsDirty{
            // False only for NoUpdateNeeded and UpdateOk.
            get { return (this.UpdateState != UpdateState.NoUpdateNeeded) & (this.UpdateState != UpdateState.UpdateOk)
                ; }
        }

        /// <summary>
        /// Returns true when there is nothing to save or when the save succeeded; returns false
        /// after restoring the entity's earlier state. Exceptions thrown inside the try are shown
        /// to the user and not rethrown.
        /// </summary>
        public bool SaveToDatabase(){
            // Records whether an outer transaction is already running. Only when none is does this
            // call begin, commit or roll back a transaction itself, so entities saved inside
            // another save share the caller's transaction.
            bool bOkTrans = this.IsTransactionRunning;
            if (!IsDirty){ //pas de sauvegarde si l'objet n'est pas modifié
                return true;
            }
            // A new entity that was then deleted was never inserted, so there is no row to delete.
            if ((this.DataState == DataState.Deleted) && (!this.EstPersistant)){ //si l'objet n'est pas persistant (ajout annulé) et a l'état supprimé on ne peut pas le supprimer de la base de donnée
                return true;
            }
            if (!bOkTrans){
                BeginTransaction();
            }
            // From here on, every exit goes through OnDataSaved or OnDataSaveError, so
            // IsDataSaving is always cleared.
            OnDataSaving(new UpdatableDataEntityEventArgs(this));
            //Registre les valeurs de sauvegarde interne
            DataState dataState = this.DataState;
            // This snapshot is restored after a failure, undoing any key or state that
            // ProcessDatabaseUpdateResult may have applied during the attempt.
            UpdateState updateState = this.UpdateState;
            Object dbKeyValue = this.DatabasePrimaryKeyValue;
            Boolean bIsPersistant = this.EstPersistant;
            try{
                //Vérification du formulaire avant sauvegarde
                if (Validate()){
                    //Transposition de l'état interne à la commande de sauvegarde
                    String sMode = String.Empty;
                    Boolean bDependancesOk = true;
                    // Added maps to "I"; Modified to "U" after DependanceUpdateBeforeModifying;
                    // Deleted to "D" after DependanceUpdateBeforeDeleting. Unchanged and any other
                    // state pass an empty mode.
                    switch (this.DataState){
                        case DataState.Added:
                            sMode = "I";
                            break;
                        case DataState.Modified:
                            bDependancesOk = DependanceUpdateBeforeModifying();
                            sMode = "U";
                            break;
                        case DataState.Deleted:
                            bDependancesOk = DependanceUpdateBeforeDeleting();
                            sMode = "D";
                            break;
                        case DataState.Unchanged:
                            sMode = String.Empty;
                            break;
                        default:
                            sMode = String.Empty;
                            break;
                    }
                    //Appel de la sauvegarde spécifique pour chaque entité
                    if (bDependancesOk && InternalSaveEntityToDatabase(sMode) && this.UpdateState == UpdateState.UpdateOk){ //on vérifie si la sauvegarde est ok en plus du retour de la fonction
                        // For inserts, DependanceUpdateAfterAdding runs after the row exists and
                        // inside the same transaction; returning false sends the save down the
                        // rollback path.
                        if ((sMode != "I") || DependanceUpdateAfterAdding()){ //Vérification des dépendances pour l'ajout
                            if (!bOkTrans){ //On commit si c'est nous qui avons démarrer la transaction
                                CommitTransaction();
                            }
                            OnDataSaved(new UpdatableDataEntityEventArgs(this, sMode));
                            return true;
                        }
                    }
                }
            }catch (Exception ex) { //Erreur courante à traité pour les entités
                // Errors from validation, the dependency hooks or the subclass save are reported
                // here and the method falls through to the restore below.
                UserMessage.MessageException(ex);
                UserMessage.MessageCritical(CB_Objets_Core.UpdatableDataEntity_SaveToDatabase_Exception_Titel, CB_Objets_Core.UpdatableDataEntity_SaveToDatabase_ExceptionMessage);
            }
            //Rollback
            SetUpdateState(updateState);
            // Also reached when validation or a dependency hook fails. For example, a new entity
            // that received a key during a failed insert goes back to Added with its old key and
            // is marked non-persistent again.
            SetDataState(dataState);
            SetObjectDatabasePrimaryKeyValue(dbKeyValue, true);
            if (!bIsPersistant){
                this.UnsetPersistentDataLoaded();
            }
            if (!bOkTrans){
                // A transaction opened by a caller is left for that caller to decide.
                RollbackTransaction();
            }
            OnDataSaveError(new UpdatableDataEntityEventArgs(this));
            return false;
        }
        //Méthode d'erreurs de sauvegarde 
        protected void ThrowNoSaveToDatabaseSupportException()
        {
            // The message is formatted with the entity's full type name.
            throw new NotSupportedException(CB_Objets_Core.UpdatableDataEntity_SaveInvalidOperation.ToFormat(GetType().FullName));
        }

        //Méthode de réaction à la sauvegarde (similaire à la méthode de syncro en cours pour repere l'état de sauvegarde)
        protected bool ProcessEntityWithUpdateResults(QueryResult qRes){
            // Passes qRes.Success on and returns it, so InternalSaveEntityToDatabase can return
            // this call directly.
            if (qRes == null){
                throw new ArgumentNullException("qRes");
            }
            ProcessDatabaseUpdateResult(qRes.Success);
            return qRes.Success;
        }
        protected bool ProcessEntityWithUpdateResults(QueryResult qRes, Object dbPrimaryKeyValue){
            if (qRes == null){
                throw new ArgumentNullException("qRes");
            }
            if (dbPrimaryKeyValue == null){
                // Unlike ProcessDatabaseUpdateResult, which simply skips a null key, this overload
                // throws.
                throw new ArgumentNullException("dbPrimaryKeyValue");
            }
            ProcessDatabaseUpdateResult(qRes.Success, dbPrimaryKeyValue);
            return qRes.Success;
        }
        /// <summary>
        /// The default hooks always allow the save to continue.
        /// </summary>
        protected virtual bool DependanceUpdateAfterAdding(){
            return true;
        }

        protected virtual bool DependanceUpdateBeforeModifying(){
            return true;
        }

        protected virtual bool DependanceUpdateBeforeDeleting(){
            return true;
        }

        public virtual bool Delete(){

            // Returns false while loading or while the state is locked, and true if the entity was
            // already Deleted.
            EvaluateDataState(DataState.Deleted, false);

            return (this.DataState == DataState.Deleted);
        }

        public virtual bool Undelete(){
            // isUndeleting lets EvaluateDataState get past its Deleted guard. A persistent entity
            // comes back as Modified rather than Unchanged, so its next save runs as an update. A
            // lock still blocks this, and the method then returns false.
            if (this.DataState != DataState.Deleted){
                return false;
            }
            if (this.EstPersistant){
                EvaluateDataState(DataState.Modified, true);
                return (this.DataState == DataState.Modified);
            }else{
                EvaluateDataState(DataState.Added, true);
                return (this.DataState == DataState.Added);
            }
        }

        public event EventHandler<ValidatingEventArgs> Validating;
        protected virtual void OnValidating(ValidatingEventArgs e){
            if (Validating != null){
                Validating(this, e);
            }
        }

        public event EventHandler Validated;
        protected virtual void OnValidated(EventArgs e){
            if (Validated != null){
                Validated(this, e);
            }
        }

        public event EventHandler ValidationFailed;
        protected virtual void OnValidationFailed(EventArgs e){
            if (ValidationFailed != null){
                ValidationFailed(this, e);
            }
        }

        /// <summary>
        /// Extra check that runs after the Validating handlers, and only if they left the entity
        /// valid.
        /// </summary>
        public ExternalEntityValidationFunc Validator { get; set; }

        protected string WarnId{
            // Uses the first non-null of the database key, IdentiteEntiteMetier and "N/A".
            get { return (DatabasePrimaryKeyValue ?? IdentiteEntiteMetier ?? "N/A").ToString(); }
        }
        protected string WarnTitleSaisieIncomplete{
            get { return CB_Objets_Core.UpdatableDataEntity_WarnTitleSaisieIncomplete.ToFormatInvariant(this.TypeEntiteMetier, this.WarnId); }
        }
        protected string WarnTitleSaisieNonValide{
            get { return CB_Objets_Core.UpdatableDataEntity_WarnTitleSaisieNonValide.ToFormatInvariant(this.TypeEntiteMetier, this.WarnId); }
        }
        protected string WarnTitleSaisieIncoherente{
            get { return CB_Objets_Core.UpdatableDataEntity_WarnTitleIncoherente.ToFormatInvariant(this.TypeEntiteMetier, this.WarnId); }
        }
        protected string WarnTitleSuppressionImpossible{
            get { return CB_Objets_Core.UpdatableDataEntity_WarnSuppressionImpossible.ToFormatInvariant(this.TypeEntiteMetier, this.WarnId); }
        }
        protected string WarnTitleUidExists{
            get { return CB_Objets_Core.UpdatableDataEntity_WarnTitleUidExists.ToFormatInvariant(this.TypeEntiteMetier); }
        }

        public bool Validate(){
            ValidatingEventArgs e = new ValidatingEventArgs();
            OnValidating(e);
            // Validator runs only when it is set and e.Validated is still true, so its result can
            // turn a pass into a failure but never a failure into a pass.
            if (Validator != null & e.Validated){
                e.Validated = Validator();
            }
            // Exactly one of Validated or ValidationFailed fires on each call.
            if (e.Validated){
                OnValidated(EventArgs.Empty);
            }else{
                OnValidationFailed(EventArgs.Empty);
            }
            return e.Validated;
        }

        #endregion Sauvegarde de l'entité

        #region Vérification d'autorisation de l'entité

        [Browsable(false)]
        public virtual bool IsAllowedAjout{
            get{
                // Read-only mode overrides the stored permission; the same pattern applies to
                // modification and suppression below.
                if (_readOnly){
                    return false;
                }
                return _isAllowedAjout;
            }
        }

        [Browsable(false)]
        public virtual bool IsAllowedModification{
            get
            {
                if (_readOnly){
                    return false;
                }
                return _isAllowedModification;
            }
        }

        [Browsable(false)]
        public virtual bool IsAllowedSuppression{
            get
            {
                if (_readOnly){
                    return false;
                }
                return _isAllowedSuppression;
            }
        }

        protected bool CheckAutorisationWhileValidation(){
            // Unchanged is always allowed. Otherwise the flag matching the current state decides.
            // For example, a Deleted entity with suppression disallowed gets the delete-refused
            // warning, naming its short type name, and false. Validate does not call this method
            // itself.
            if (_dataState == DataState.Unchanged){
                return true;
            }
            if (_dataState == DataState.Added & _isAllowedAjout){
                return true;
            }
            if (_dataState == DataState.Modified & _isAllowedModification){
                return true;
            }
            if (_dataState == DataState.Deleted & _isAllowedSuppression){
                return true;
            }
            String sErrorMessage;
            switch (_dataState){
                case DataState.Added:
                    sErrorMessage = CB_Objets_Core.UpdatableDataEntity_CheckAutorisationWhileValidation_Add_Refused;
                    break;
                case DataState.Modified:
                    sErrorMessage = CB_Objets_Core.UpdatableDataEntity_CheckAutorisationWhileValidation_Modify_Refused;
                    break;
                case DataState.Deleted:
                    sErrorMessage = CB_Objets_Core.UpdatableDataEntity_CheckAutorisationWhileValidation_Delete_Refused;
                    break;
                case DataState.Unchanged:
                    return false;
                default:
                    return false;
            }
            UserMessage.MessageWarning(CB_Objets_Core.UpdatableDataEntity_CheckAutorisationWhileValidation_Warn_Titel, sErrorMessage, GetType().Name);
            return false;
        }

        #endregion Vérification d'autorisation de l'entité

        protected virtual void SetReadOnly(bool value){
            // Changes are reported through the keep-datastate helpers so permission toggles do not
            // mark the entity Modified.
            OnPropertyChangingWithoutDatastateCheck("IsReadOnly");
            _readOnly = value;
            OnPropertyChangedWithKeepDatastate("IsReadOnly");
        }
        protected void SetIsAllowedModification(Boolean value){
            OnPropertyChangingWithoutDatastateCheck("IsAllowedModification");
            _isAllowedModification = value;
            OnPropertyChangedWithKeepDatastate("IsAllowedModification");
        }
        protected void SetIsAllowedAjout(Boolean value){
            OnPropertyChangingWithoutDatastateCheck("IsAllowedAjout");
            _isAllowedAjout = value;
            OnPropertyChangedWithKeepDatastate("IsAllowedAjout");
        }
        protected void SetIsAllowedSuppression(Boolean value){
            this.OnPropertyChanging("IsAllowedSuppression");
            _isAllowedSuppression = value;
            OnPropertyChangedWithKeepDatastate("IsAllowedSuppression");
        }
        protected sealed override void SetIsAllowedAffichage(Boolean value){
            // Both flags are held for the whole base call, so a display-permission change neither
            // marks the entity Modified nor reaches the property-changing check. The override is
            // sealed so derived classes keep this behaviour.
            _ignoreDataStateCheck = true;
            _skipDataStateEvaluation = true;
            base.SetIsAllowedAffichage(value);
            _ignoreDataStateCheck = false;
            _skipDataStateEvaluation = false;
        }
    }
}
