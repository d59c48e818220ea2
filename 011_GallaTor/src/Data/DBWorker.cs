using System;
using System.Data;
using System.Data.Common;
using System.Globalization;
using GallaTor.Common;
using GallaTor.Data.Common;
using GallaTor.Extensions;
using GallaTor.Objets.Core;

namespace GallaTor.Data
{
    /// <summary>
    /// Classe de base de tous les objets d'accès aux bases de données : elle ouvre les connexions,
    /// exécute les commandes (dans la transaction en cours s'il y en a une), gère la transaction et
    /// déclenche les événements de requête. Chaque fournisseur dérivé donne sa connexion et son
    /// adaptateur par <see cref="OnDBConnectionNeeded"/> et <see cref="OnDBDataAdapterNeeded"/>.
    /// </summary>
    public abstract class DBWorker : IDatabaseTransaction, IDataQueryExecEvents
    {
        #region Arguments des demandes d'objets au fournisseur

        /// <summary>
        /// Demande d'une connexion pour la chaîne de connexion donnée.
        /// </summary>
        public sealed class DBConnectionInitializationEventArgs : EventArgs
        {
            public DBConnectionInitializationEventArgs(string connectionString)
            {
                ConnectionString = connectionString;
            }

            public string ConnectionString { get; private set; }

            /// <summary>
            /// Connexion (non ouverte) fournie par le worker dérivé.
            /// </summary>
            public DbConnection Connection { get; set; }
        }

        /// <summary>
        /// Demande d'un adaptateur de données, sans commande (le worker lui donne la sienne).
        /// </summary>
        public sealed class DBDataAdapterInitializationEventArgs : EventArgs
        {
            public DbDataAdapter DataAdapter { get; set; }
        }

        #endregion

        private const string SELECT_PROPERTY = "SELECT Value FROM sys_DB_PROPERTIES WHERE (PropName=@propName)";

        private string _chaineConnexion;
        private DbTransaction _transaction;
        private Guid _transGuid = Guid.Empty;
        private Guid _spyGuid = Guid.Empty;
        private bool _isExecutingQuery;

        /// <summary>
        /// Constructeur de <see cref="DBWorker"/>.
        /// </summary>
        /// <param name="eDatabaseType">Type de base de données.</param>
        /// <param name="sChaineConnexion">Chaîne de connexion.</param>
        /// <param name="iTimeout">Temps d'attente par défaut des commandes (secondes).</param>
        /// <param name="sDatabaseName">Nom de la base de données.</param>
        /// <param name="schema">Schéma de travail.</param>
        protected DBWorker(DatabaseTypeEnum eDatabaseType, string sChaineConnexion, int iTimeout, string sDatabaseName, string schema)
        {
            // La chaîne est seulement gardée : chaque worker dérivé l'analyse dans son propre constructeur.
            DatabaseType = eDatabaseType;
            _chaineConnexion = sChaineConnexion;
            Timeout = iTimeout;
            DatabaseName = sDatabaseName;
            Schema = schema;
        }

        #region Méthodes à implémenter par les fournisseurs

        /// <summary>
        /// Fournit la connexion propre au fournisseur (<see cref="DBConnectionInitializationEventArgs.Connection"/>).
        /// </summary>
        protected abstract void OnDBConnectionNeeded(DBConnectionInitializationEventArgs e);

        /// <summary>
        /// Fournit l'adaptateur propre au fournisseur (<see cref="DBDataAdapterInitializationEventArgs.DataAdapter"/>).
        /// </summary>
        protected abstract void OnDBDataAdapterNeeded(DBDataAdapterInitializationEventArgs e);

        /// <summary>
        /// Traite une nouvelle chaîne de connexion : l'utilisateur et le mot de passe sont remis à vide,
        /// le worker dérivé les relit ensuite dans la chaîne.
        /// </summary>
        protected virtual void ProcessConnectionString(string sChaineConnexion)
        {
            SetUser(string.Empty);
            SetPassword(string.Empty);
        }

        /// <summary>
        /// Lit la version de la base dans la table sys_DB_PROPERTIES (version non définie si absente).
        /// </summary>
        protected virtual DBVersion FindDatabaseVersion()
        {
            object res = ExecuteScalar(CommandType.Text, SELECT_PROPERTY, CreateParameter("@propName", DatabaseVersionPropertyName));
            return res == null ? new DBVersion() : new DBVersion(res.ToString().ToInt());
        }

        /// <summary>
        /// Lit la date de mise à jour de la base dans la table sys_DB_PROPERTIES (date par défaut si absente).
        /// </summary>
        protected virtual DateTime FindDatabaseUpdateDate()
        {
            object res = ExecuteScalar(CommandType.Text, SELECT_PROPERTY, CreateParameter("@propName", DatabaseUpdateDatePropertyName));
            return res == null ? new DateTime() : res.ToString().ToDateTime(CultureInfo.CurrentCulture);
        }

        #endregion

        #region Propriétés

        public DatabaseTypeEnum DatabaseType { get; private set; }

        /// <summary>
        /// Obtient ou définit la chaîne de connexion ; une nouvelle chaîne est analysée par <see cref="ProcessConnectionString"/>.
        /// </summary>
        public string ChaineConnexion
        {
            get { return _chaineConnexion; }
            set
            {
                _chaineConnexion = value;
                ProcessConnectionString(value);
            }
        }

        /// <summary>
        /// Temps d'attente par défaut des commandes (utilisé quand une méthode reçoit -1).
        /// </summary>
        public int Timeout { get; private set; }

        public string DatabaseName { get; private set; }

        public string Schema { get; private set; }

        public string User { get; private set; }

        public string Pwd { get; private set; }

        /// <summary>
        /// Nom de la propriété de base contenant la version.
        /// </summary>
        public virtual string DatabaseVersionPropertyName => "DatabaseVersion";

        /// <summary>
        /// Nom de la propriété de base contenant la date de mise à jour.
        /// </summary>
        public virtual string DatabaseUpdateDatePropertyName => "DatabaseUpdateDate";

        /// <summary>
        /// Version de la base, relue à chaque appel (donc à jour après une mise à jour).
        /// </summary>
        public DBVersion DatabaseVersion => FindDatabaseVersion();

        /// <summary>
        /// Date de la dernière mise à jour de la base, relue à chaque appel.
        /// </summary>
        public DateTime DatabaseUpdateDate => FindDatabaseUpdateDate();

        protected void SetUser(string sUser) => User = sUser;

        /// <summary>
        /// En connexion approuvée, l'utilisateur est celui de la session.
        /// </summary>
        protected void SetUser(string sUser, bool bTrustedConnection) => User = bTrustedConnection ? Environment.UserName : sUser;

        protected void SetPassword(string sPassword) => Pwd = sPassword;

        protected void SetDatabaseName(string sDatabaseName) => DatabaseName = sDatabaseName;

        #endregion

        #region Evénements

        public event EventHandler<DataProcessingEventArgs> DataProcessingEventOccured;
        public event EventHandler<BeginExecQueryEventArgs> BeginExecQuery;
        public event EventHandler<EndExecQueryEventArgs> EndExecQuery;
        public event EventHandler<ExecQueryErrorEventArgs> ExecQueryError;

        /// <summary>
        /// Déclenché quand <see cref="IsExecutingQuery"/> change.
        /// </summary>
        public event EventHandler BusyStateChanged;

        /// <summary>
        /// Détermine si une commande est en cours d'exécution.
        /// </summary>
        public bool IsExecutingQuery
        {
            get { return _isExecutingQuery; }
            private set
            {
                if (_isExecutingQuery == value) return;
                _isExecutingQuery = value;
                BusyStateChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        protected virtual void OnBeginExecQuery(BeginExecQueryEventArgs e)
        {
            IsExecutingQuery = true;
            BeginExecQuery?.Invoke(this, e);
        }

        protected virtual void OnEndExecQuery(EndExecQueryEventArgs e)
        {
            EndExecQuery?.Invoke(this, e);
            IsExecutingQuery = false;
        }

        protected virtual void OnExecQueryError(ExecQueryErrorEventArgs e)
        {
            ExecQueryError?.Invoke(this, e);
            IsExecutingQuery = false;
        }

        /// <summary>
        /// Transmet l'événement aux abonnés de <see cref="DataProcessingEventOccured"/> et au handler
        /// de l'appel, une seule fois s'il est déjà abonné.
        /// </summary>
        private void RaiseDataProcessing(EventHandler<DataProcessingEventArgs> handler, DataProcessingEventType eventType, EventArgs e)
        {
            DataProcessingEventArgs args = new DataProcessingEventArgs(eventType, e);
            EventHandler<DataProcessingEventArgs> subscribers = DataProcessingEventOccured;
            subscribers?.Invoke(this, args);
            if (handler != null && (subscribers == null || Array.IndexOf(subscribers.GetInvocationList(), handler) < 0))
            {
                handler(this, args);
            }
        }

        #endregion

        #region Connexions et exécution

        private DbConnection CreateConnection()
        {
            DBConnectionInitializationEventArgs e = new DBConnectionInitializationEventArgs(ChaineConnexion);
            OnDBConnectionNeeded(e);
            return e.Connection;
        }

        /// <summary>
        /// Crée un paramètre du fournisseur de ce worker.
        /// </summary>
        protected DbParameter CreateParameter(string name, object value)
        {
            using (DbConnection cnx = CreateConnection())
            using (DbCommand cmd = cnx.CreateCommand())
            {
                DbParameter param = cmd.CreateParameter();
                param.ParameterName = name;
                param.Value = value;
                return param;
            }
        }

        /// <summary>
        /// Vérifie que la connexion à la base de données peut s'ouvrir.
        /// </summary>
        public bool CheckConnection()
        {
            try
            {
                using (DbConnection cnx = CreateConnection())
                {
                    cnx.Open();
                    return true;
                }
            }
            catch (DbException ex)
            {
                MessageLogger.Logger(LogMode.NewLineWithHour, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Exécute une commande dans la transaction en cours (si <paramref name="bTransactionnal"/> et s'il y en a une)
        /// ou sur une connexion propre. Une erreur de base de données déclenche l'événement d'erreur et
        /// retourne <paramref name="failure"/>.
        /// </summary>
        private T Execute<T>(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout,
                             bool bTransactionnal, DbParameter[] oCommandParameters, Func<DbCommand, T> run, Func<T, object> logResult, T failure)
        {
            Guid uid = Guid.NewGuid();
            bool bOwnConnection = !(bTransactionnal && IsTransactionRunning);
            DbConnection cnx = bOwnConnection ? CreateConnection() : _transaction.Connection;
            DbCommand cmd = null;
            try
            {
                cmd = cnx.CreateCommand();
                cmd.CommandType = eCommandType;
                cmd.CommandText = sCommandText;
                cmd.CommandTimeout = iTimeout == -1 ? Timeout : iTimeout;
                if (!bOwnConnection) cmd.Transaction = _transaction;
                if (oCommandParameters != null) cmd.Parameters.AddRange(oCommandParameters);

                BeginExecQueryEventArgs eBegin = new BeginExecQueryEventArgs(cmd, uid);
                OnBeginExecQuery(eBegin);
                RaiseDataProcessing(handler, DataProcessingEventType.BeginExecQuery, eBegin);
                DataAccessSpy.LogSql(cmd, true);

                if (bOwnConnection) cnx.Open();
                T res = run(cmd);
                DataAccessSpy.LogResultSql(logResult(res));

                EndExecQueryEventArgs eEnd = new EndExecQueryEventArgs(uid);
                OnEndExecQuery(eEnd);
                RaiseDataProcessing(handler, DataProcessingEventType.EndExecQuery, eEnd);
                return res;
            }
            catch (DbException ex)
            {
                DataAccessSpy.LogResultSql(ex.Message);
                MessageLogger.Logger(LogMode.NewLineWithHour, ex.Message);
                ExecQueryErrorEventArgs eErr = new ExecQueryErrorEventArgs(eCommandType, sCommandText, ex, uid);
                OnExecQueryError(eErr);
                RaiseDataProcessing(handler, DataProcessingEventType.ExecQueryError, eErr);
                return failure;
            }
            finally
            {
                // Les paramètres sont libérés pour pouvoir servir à une autre commande.
                cmd?.Parameters.Clear();
                cmd?.Dispose();
                if (bOwnConnection) cnx.Dispose();
                IsExecutingQuery = false;
            }
        }

        private DataSet Fill(DbCommand cmd)
        {
            DBDataAdapterInitializationEventArgs e = new DBDataAdapterInitializationEventArgs();
            OnDBDataAdapterNeeded(e);
            using (DbDataAdapter adapter = e.DataAdapter)
            {
                adapter.SelectCommand = cmd;
                DataSet ds = new DataSet();
                ds.Locale = CultureInfo.InvariantCulture;
                adapter.Fill(ds);
                return ds;
            }
        }

        #endregion

        #region ExecuteScalar

        /// <summary>
        /// Retourne la première colonne de la première ligne, <c>null</c> si elle est absente ou <see cref="DBNull"/>, ou en cas d'erreur.
        /// </summary>
        public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params DbParameter[] oCommandParameters)
        {
            return Execute(handler, eCommandType, sCommandText, iTimeout, true, oCommandParameters,
                           cmd => { object res = cmd.ExecuteScalar(); return res == DBNull.Value ? null : res; }, res => res, null);
        }

        public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params DbParameter[] oCommandParameters)
            => ExecuteScalar(handler, eCommandType, sCommandText, -1, oCommandParameters);

        public object ExecuteScalar(CommandType eCommandType, string sCommandText, int iTimeout, params DbParameter[] oCommandParameters)
            => ExecuteScalar(null, eCommandType, sCommandText, iTimeout, oCommandParameters);

        public object ExecuteScalar(CommandType eCommandType, string sCommandText, params DbParameter[] oCommandParameters)
            => ExecuteScalar(null, eCommandType, sCommandText, -1, oCommandParameters);

        #endregion

        #region ExecuteNonQuery

        private QueryResult InternalExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, bool bTransactionnal, DbParameter[] oCommandParameters)
        {
            // Un ordre sans ligne touchée (DDL) peut rendre -1 : ce n'est pas un échec.
            return Execute(handler, eCommandType, sCommandText, iTimeout, bTransactionnal, oCommandParameters,
                           cmd => new QueryResult(Math.Max(cmd.ExecuteNonQuery(), 0)), res => res.NbRecords, new QueryResult(-1));
        }

        /// <summary>
        /// Exécute une commande dans la transaction en cours s'il y en a une ; <see cref="QueryResult.Success"/> est faux en cas d'erreur.
        /// </summary>
        public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params DbParameter[] oCommandParameters)
            => InternalExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, true, oCommandParameters);

        public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params DbParameter[] oCommandParameters)
            => InternalExecuteNonQuery(handler, eCommandType, sCommandText, -1, true, oCommandParameters);

        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, int iTimeout, params DbParameter[] oCommandParameters)
            => InternalExecuteNonQuery(null, eCommandType, sCommandText, iTimeout, true, oCommandParameters);

        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, params DbParameter[] oCommandParameters)
            => InternalExecuteNonQuery(null, eCommandType, sCommandText, -1, true, oCommandParameters);

        /// <summary>
        /// Exécute une commande sur sa propre connexion, en dehors de toute transaction.
        /// </summary>
        public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params DbParameter[] oCommandParameters)
            => InternalExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, false, oCommandParameters);

        public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params DbParameter[] oCommandParameters)
            => InternalExecuteNonQuery(handler, eCommandType, sCommandText, -1, false, oCommandParameters);

        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, int iTimeout, params DbParameter[] oCommandParameters)
            => InternalExecuteNonQuery(null, eCommandType, sCommandText, iTimeout, false, oCommandParameters);

        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, params DbParameter[] oCommandParameters)
            => InternalExecuteNonQuery(null, eCommandType, sCommandText, -1, false, oCommandParameters);

        #endregion

        #region ExecuteReader

        /// <summary>
        /// Lit les enregistrements un à un ; <paramref name="pOnRead"/> retourne <c>true</c> pour stopper la lecture.
        /// <see cref="QueryResult.NbRecords"/> est le nombre d'enregistrements lus.
        /// </summary>
        public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params DbParameter[] oCommandParameters)
        {
            return Execute(handler, eCommandType, sCommandText, iTimeout, true, oCommandParameters, cmd =>
            {
                int nb = 0;
                using (DbDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        nb++;
                        if (pOnRead != null && pOnRead(reader)) break;
                    }
                }
                return new QueryResult(nb);
            }, res => res.NbRecords, new QueryResult(-1));
        }

        public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params DbParameter[] oCommandParameters)
            => ExecuteReader(handler, eCommandType, sCommandText, -1, pOnRead, oCommandParameters);

        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params DbParameter[] oCommandParameters)
            => ExecuteReader(null, eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);

        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params DbParameter[] oCommandParameters)
            => ExecuteReader(null, eCommandType, sCommandText, -1, pOnRead, oCommandParameters);

        #endregion

        #region GetDataSet / GetDataTable / GetDataRow

        /// <summary>
        /// Retourne le DataSet du résultat, <c>null</c> en cas d'erreur.
        /// </summary>
        public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params DbParameter[] oCommandParameters)
            => Execute(handler, eCommandType, sCommandText, iTimeOut, true, oCommandParameters, Fill, res => res.Tables.Count, null);

        public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params DbParameter[] oCommandParameters)
            => GetDataSet(handler, eCommandType, sCommandText, -1, oCommandParameters);

        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, int iTimeOut, params DbParameter[] oCommandParameters)
            => GetDataSet(null, eCommandType, sCommandText, iTimeOut, oCommandParameters);

        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, params DbParameter[] oCommandParameters)
            => GetDataSet(null, eCommandType, sCommandText, -1, oCommandParameters);

        /// <summary>
        /// Retourne la première table du résultat, <c>null</c> s'il n'y en a pas ou en cas d'erreur.
        /// </summary>
        public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params DbParameter[] oCommandParameters)
        {
            DataSet ds = GetDataSet(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
            return (ds == null || ds.Tables.Count == 0) ? null : ds.Tables[0];
        }

        public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params DbParameter[] oCommandParameters)
            => GetDataTable(handler, eCommandType, sCommandText, -1, oCommandParameters);

        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, int iTimeOut, params DbParameter[] oCommandParameters)
            => GetDataTable(null, eCommandType, sCommandText, iTimeOut, oCommandParameters);

        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, params DbParameter[] oCommandParameters)
            => GetDataTable(null, eCommandType, sCommandText, -1, oCommandParameters);

        /// <summary>
        /// Retourne la première ligne de la première table, <c>null</c> s'il n'y en a pas ou en cas d'erreur.
        /// </summary>
        public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params DbParameter[] oCommandParameters)
        {
            DataTable dt = GetDataTable(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
            return (dt == null || dt.Rows.Count == 0) ? null : dt.Rows[0];
        }

        public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params DbParameter[] oCommandParameters)
            => GetDataRow(handler, eCommandType, sCommandText, -1, oCommandParameters);

        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, int iTimeOut, params DbParameter[] oCommandParameters)
            => GetDataRow(null, eCommandType, sCommandText, iTimeOut, oCommandParameters);

        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, params DbParameter[] oCommandParameters)
            => GetDataRow(null, eCommandType, sCommandText, -1, oCommandParameters);

        #endregion

        #region Transactions

        public bool IsTransactionRunning => _transaction != null;

        /// <summary>
        /// Détermine si <paramref name="uid"/> est l'identifiant de la transaction en cours.
        /// </summary>
        public bool IsValidTransGuid(Guid uid) => IsTransactionRunning && uid == _transGuid;

        public Guid BeginTransaction() => BeginTransaction(IsolationLevel.ReadCommitted, false);

        public Guid BeginTransaction(IsolationLevel eLevelIsolation) => BeginTransaction(eLevelIsolation, false);

        /// <summary>
        /// Démarre une transaction et retourne son identifiant, à rendre pour la valider ou l'annuler.
        /// Si une transaction est déjà en cours, retourne <see cref="Guid.Empty"/> : seul celui qui l'a
        /// démarrée peut la terminer.
        /// </summary>
        /// <param name="eLevelIsolation">Niveau d'isolation.</param>
        /// <param name="bLogger">Trace les commandes de la transaction dans <see cref="DataAccessSpy"/>.</param>
        public Guid BeginTransaction(IsolationLevel eLevelIsolation, bool bLogger)
        {
            if (IsTransactionRunning) return Guid.Empty;

            DbConnection cnx = CreateConnection();
            try
            {
                cnx.Open();
                _transaction = cnx.BeginTransaction(eLevelIsolation);
            }
            catch
            {
                cnx.Dispose();
                throw;
            }
            _transGuid = Guid.NewGuid();
            if (bLogger) _spyGuid = DataAccessSpy.BeginLogging(_transGuid.ToString(), false);
            return _transGuid;
        }

        /// <summary>
        /// Valide la transaction en cours si <paramref name="uid"/> est le sien ; sinon ne fait rien.
        /// </summary>
        public void CommitTransaction(Guid uid)
        {
            if (!IsValidTransGuid(uid)) return;
            try
            {
                _transaction.Commit();
            }
            finally
            {
                EndTransaction();
            }
        }

        /// <summary>
        /// Annule la transaction en cours si <paramref name="uid"/> est le sien ; sinon ne fait rien.
        /// </summary>
        public void RollbackTransaction(Guid uid)
        {
            if (!IsValidTransGuid(uid)) return;
            try
            {
                _transaction.Rollback();
            }
            finally
            {
                EndTransaction();
            }
        }

        private void EndTransaction()
        {
            DbConnection cnx = _transaction.Connection;
            _transaction.Dispose();
            cnx?.Dispose();
            _transaction = null;
            _transGuid = Guid.Empty;
            DataAccessSpy.StopLogging(_spyGuid);
            _spyGuid = Guid.Empty;
        }

        /// <summary>
        /// Exécute les commandes dans une transaction, arrêtée à la première erreur.
        /// </summary>
        /// <param name="bLogger">Écrit dans le journal les messages de début et de fin de chaque commande.</param>
        /// <param name="iTimeout">Temps d'attente de chaque commande (-1 pour celui du worker).</param>
        /// <param name="bCommit"><c>true</c> pour valider, <c>false</c> pour annuler à la fin (essai seulement).</param>
        /// <param name="codeBeforeCommit">Code à exécuter avant la fin ; <c>false</c> annule la transaction.</param>
        /// <param name="commands">Commandes à exécuter dans l'ordre.</param>
        /// <param name="handler">Handler des événements de chaque commande ; peut être <c>null</c>.</param>
        /// <returns><c>true</c> si toutes les commandes et <paramref name="codeBeforeCommit"/> ont réussi.</returns>
        public bool ExecuteCommandsInTransaction(bool bLogger, int iTimeout, bool bCommit, ExternalCodeValidationFunc codeBeforeCommit, UpdateSqlCommand[] commands, EventHandler<DataProcessingEventArgs> handler)
        {
            Guid uid = BeginTransaction(IsolationLevel.ReadCommitted, false);
            bool bResult = true;
            foreach (UpdateSqlCommand command in commands)
            {
                if (bLogger && command.HasBeginLogMessage) MessageLogger.Logger(LogMode.NewLineWithHour, command.BeginLogMessage);
                if (!ExecuteNonQuery(handler, CommandType.Text, command.SqlCommand, iTimeout).Success)
                {
                    bResult = false;
                    break;
                }
                if (bLogger && command.HasEndLogMessage) MessageLogger.Logger(LogMode.ResultLine, command.EndLogMessage);
            }
            bResult = bResult && (codeBeforeCommit == null || codeBeforeCommit());
            if (bResult && bCommit)
            {
                CommitTransaction(uid);
            }
            else
            {
                RollbackTransaction(uid);
            }
            return bResult;
        }

        #endregion
    }
}
