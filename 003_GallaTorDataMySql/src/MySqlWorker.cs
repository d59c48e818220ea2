using System;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.Collections.Specialized;

using MySql.Data.MySqlClient;

using GallaTor.Extensions;

namespace GallaTor.Data.MySql
{
    /// <summary>
    /// Objet assurant les opérations d'accès à la base de données MySQL
    /// </summary>
    public abstract class MySqlWorker : DBWorker
    {
        #region CONSTRUCTOR
        /// <summary>
        /// 60 is the default command timeout given to the base worker. Methods taking a timeout of
        /// -1 fall back to the timeout defined for this object.
        /// </summary>
        protected MySqlWorker(string sChaineConnexion, string sDatabaseName, string schema)
            : base(Common.DatabaseTypeEnum.MySql, sChaineConnexion, 60, sDatabaseName, schema)
        {
            // This check runs after the base constructor, which has already received the string.
            if (string.IsNullOrEmpty(sChaineConnexion))
            {
                throw new ArgumentNullException(nameof(sChaineConnexion));
            }

            // The private method is called instead of the virtual ProcessConnectionString. The
            // construction path therefore never depends on an override in a derived class.
            Local_ProcessConnectionString(sChaineConnexion);
        }

        /// <summary>
        /// This calls base.ProcessConnectionString explicitly, not the override. The override calls
        /// back into this method, so a virtual call here would recurse without end.
        /// </summary>
        private void Local_ProcessConnectionString(string sChaineConnexion)
        {
            // Additional treatments
            base.ProcessConnectionString(sChaineConnexion);

            //************************************
            string[] cols = sChaineConnexion.Split(";".ToCharArray());
            for (int i = 0; i <= cols.Length - 1; i++)
            {
                // The key is the text before the first '=' and the value all that follows, so
                // "password=a=b" yields "a=b".
                string[] sCel = cols[i].Split("=".ToCharArray(), 2);
                // Keys are matched trimmed and in any case, as the connector reads them; other
                // names such as "uid=" are ignored. An empty entry, such as after the final ';',
                // matches nothing.
                switch (sCel[0].Trim().ToLowerInvariant())
                {
                    case "server":
                        Serveur = sCel[1];
                        break;

                    case "database":
                        Database = sCel[1];
                        break;

                    // The port is kept as text, exactly as it appears in the connection string.
                    case "port":
                        Port = sCel[1];
                        break;

                    case "user":
                        SetUser(sCel[1]);
                        break;

                    case "password":
                        SetPassword(sCel[1]);
                        break;
                }
            }
        }

        protected override void ProcessConnectionString(string sChaineConnexion)
        {
            if (string.IsNullOrEmpty(sChaineConnexion))
            {
                throw new ArgumentNullException(nameof(sChaineConnexion));
            }

            Local_ProcessConnectionString(sChaineConnexion);
        }

        #endregion

        #region HANDLERS IMPLEMENTATIONS
        /// <summary>
        /// Sealed so every derived worker uses the MySQL connector. A new connection is created on
        /// each request, built from the connection string carried by the event.
        /// </summary>
        protected sealed override void OnDBConnectionNeeded(DBConnectionInitializationEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            e.Connection = new MySqlConnection(e.ConnectionString);
        }

        /// <summary>
        /// Sealed for the same reason. The adapter is handed out without a command, which the base
        /// is expected to attach.
        /// </summary>
        protected sealed override void OnDBDataAdapterNeeded(DBDataAdapterInitializationEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            e.DataAdapter = new MySqlDataAdapter();
        }
        #endregion

        #region FINDDATABASEVERSION
        /// <summary>
        /// ExecuteScalar returns null when no row matches, and the result is then an unset
        /// DBVersion. BaseMySqlUpdater uses that state to choose INSERT rather than UPDATE.
        /// </summary>
        protected override DBVersion FindDatabaseVersion()
        {
            var objVersion = ExecuteScalar(CommandType.Text,
                                            "SELECT Value FROM sys_DB_PROPERTIES WHERE (PropName=@propName)",
                                            new MySqlParameter("@propName", DatabaseVersionPropertyName));

            // The stored text is converted to an integer, e.g. '12' gives version 12. The Value
            // column is NOT NULL, so a present row never yields DBNull.
            return objVersion == null ? new DBVersion() : new DBVersion(objVersion.ToString().ToInt());
        }
        #endregion

        #region FINDDATABASEUPDATEDATE

        /// <summary>
        /// A missing row gives default(DateTime). FillParameterMySql(DateTime) also treats that
        /// value as "no date".
        /// </summary>
        protected override DateTime FindDatabaseUpdateDate()
        {
            var objUpdateDate = ExecuteScalar(CommandType.Text,
                                              "SELECT Value FROM sys_DB_PROPERTIES WHERE (PropName=@propName)",
                                              new MySqlParameter("@propName", DatabaseUpdateDatePropertyName));

            // The text is parsed with the current culture, the one CreateDatabase and the updater
            // write it with.
            return objUpdateDate == null ? new DateTime() : objUpdateDate.ToString().ToDateTime(CultureInfo.CurrentCulture);
        }

        #endregion

        #region PROPERTIES
        /// <summary>
        /// Indique le nom du serveur sur lequel se trouve la base de données
        /// </summary>
        public string Serveur
        {
            get;
            private set;
        }

        /// <summary>
        /// Obtient le port à utiliser pour accéder aux données
        /// </summary>
        public string Port
        {
            get;
            private set;
        }

        /// <summary>
        /// Obtient le nom de la base de données sur laquelle on souhaite travailler
        /// </summary>
        public string Database
        {
            get;
            private set;
        }
        #endregion

        #region EXECUTE SCALAR
        /// <summary>
        /// Exécute une commande de type SQL et retourne une valeur Scalar
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="iTimeout">Temps d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        /// <returns>Valeur Scalar</returns>
        [CLSCompliant(false)]
        public object ExecuteScalar(CommandType eCommandType, string sCommandText, int iTimeout, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteScalar(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Exécute une commande de type SQL et retourne une valeur Scalar
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        /// <returns>Valeur Scalar</returns>
        [CLSCompliant(false)]
        public object ExecuteScalar(CommandType eCommandType, string sCommandText, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteScalar(eCommandType, sCommandText, oCommandParameters);
        }
        #endregion

        #region EXECUTE NON QUERY
        /// <summary>
        /// Exécute une commande de type SQL non transactionnelle
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="iTimeout">Temps d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        /// <returns>Valeur Scalar</returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, int iTimeout, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Exécute une commande de type SQL non transactionnelle
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        /// <returns>Valeur Scalar</returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Effectue une mise à jour des données de la base utilisant le mécanisme des connexions transactionnelles
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Effectue une mise à jour des données de la base utilisant le mécanisme des connexions transactionnelles
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="iTimeout">Temps d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, int iTimeout, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }
        #endregion

        #region EXECUTE READER
        /// <summary>
        /// Exécute une requête utilisant un DataReader
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="iTimeout">Temps d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="pOnRead">Méthode appelée lors de la lecture d'un enregistrement
        /// <para>La méthode doit retourner <c>True</c> pour stopper la lecture</para></param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteReader(eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
        }

        /// <summary>
        /// Exécute une requête utilisant un DataReader
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="pOnRead">Méthode appelée lors de la lecture d'un enregistrement
        /// <para>La méthode doit retourner <c>True</c> pour stopper la lecture</para></param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteReader(eCommandType, sCommandText, pOnRead, oCommandParameters);
        }
        #endregion

        #region GETDATASET
        /// <summary>
        /// Retourne un dataset
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="iTimeOut">Durée maximale d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, int iTimeOut, params MySqlParameter[] oCommandParameters)
        {
            return base.GetDataSet(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Retourne un dataset
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, params MySqlParameter[] oCommandParameters)
        {
            return base.GetDataSet(eCommandType, sCommandText, oCommandParameters);
        }
        #endregion

        #region GETDATATABLE
        /// <summary>
        /// Retourne un DataTable
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="iTimeOut">Durée maximale d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, int iTimeOut, params MySqlParameter[] oCommandParameters)
        {
            return base.GetDataTable(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Retourne un DataTable
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, params MySqlParameter[] oCommandParameters)
        {
            return base.GetDataTable(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Retourne un datarow à partir d'une requête de type SQL
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Requête à exécuter</param>
        /// <param name="iTimeOut">Durée maximale d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, int iTimeOut, params MySqlParameter[] oCommandParameters)
        {
            return base.GetDataRow(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Retourne un datarow à partir d'une requête de type SQL
        /// </summary>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Requête à exécuter</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, params MySqlParameter[] oCommandParameters)
        {
            return base.GetDataRow(eCommandType, sCommandText, oCommandParameters);
        }
        #endregion

        #region EXECUTE SCALAR w/ HANDLER
        /// <summary>
        /// Exécute une commande de type SQL et retourne une valeur Scalar
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="iTimeout">Temps d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        /// <returns>Valeur Scalar</returns>
        [CLSCompliant(false)]
        public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteScalar(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Exécute une commande de type SQL et retourne une valeur Scalar
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        /// <returns>Valeur Scalar</returns>
        [CLSCompliant(false)]
        public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteScalar(handler, eCommandType, sCommandText, oCommandParameters);
        }
        #endregion

        #region EXECUTE NON QUERY w/ HANDLER
        /// <summary>
        /// Exécute une commande de type SQL non transactionnelle
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="iTimeout">Temps d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        /// <returns>Valeur Scalar</returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Exécute une commande de type SQL non transactionnelle
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        /// <returns>Valeur Scalar</returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Effectue une mise à jour des données de la base utilisant le mécanisme des connexions transactionnelles
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Effectue une mise à jour des données de la base utilisant le mécanisme des connexions transactionnelles
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="iTimeout">Temps d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }
        #endregion

        #region EXECUTE READER w/ HANDLER
        /// <summary>
        /// Exécute une requête utilisant un DataReader
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="iTimeout">Temps d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="pOnRead">Méthode appelée lors de la lecture d'un enregistrement
        /// <para>La méthode doit retourner <c>True</c> pour stopper la lecture</para></param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteReader(handler, eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
        }

        /// <summary>
        /// Exécute une requête utilisant un DataReader
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="pOnRead">Méthode appelée lors de la lecture d'un enregistrement
        /// <para>La méthode doit retourner <c>True</c> pour stopper la lecture</para></param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params MySqlParameter[] oCommandParameters)
        {
            return base.ExecuteReader(handler, eCommandType, sCommandText, pOnRead, oCommandParameters);
        }
        #endregion

        #region GETDATASET w/ HANDLER
        /// <summary>
        /// Retourne un dataset
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="iTimeOut">Durée maximale d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params MySqlParameter[] oCommandParameters)
        {
            return base.GetDataSet(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Retourne un dataset
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params MySqlParameter[] oCommandParameters)
        {
            return base.GetDataSet(handler, eCommandType, sCommandText, oCommandParameters);
        }
        #endregion

        #region GETDATATABLE w/ HANDLER
        /// <summary>
        /// Retourne un DataTable
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="iTimeOut">Durée maximale d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params MySqlParameter[] oCommandParameters)
        {
            return base.GetDataTable(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Retourne un DataTable
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Texte de la commande</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params MySqlParameter[] oCommandParameters)
        {
            return base.GetDataTable(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Retourne un datarow à partir d'une requête de type SQL
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Requête à exécuter</param>
        /// <param name="iTimeOut">Durée maximale d'attente avant erreur d'éxécution (<c>-1</c> pour utiliser le temps d'attente défini pour cet objet)</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params MySqlParameter[] oCommandParameters)
        {
            return base.GetDataRow(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Retourne un datarow à partir d'une requête de type SQL
        /// </summary>
        /// <param name="handler">Client method to call on data modification ; can be null</param>
        /// <param name="eCommandType">Type de commande</param>
        /// <param name="sCommandText">Requête à exécuter</param>
        /// <param name="oCommandParameters">Paramètres de la commande</param>
        [CLSCompliant(false)]
        public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params MySqlParameter[] oCommandParameters)
        {
            return base.GetDataRow(handler, eCommandType, sCommandText, oCommandParameters);
        }
        #endregion

        #region Database creation & Maintenance
        /// <summary>
        /// Crée la base de données
        /// </summary>
        public void CreateDatabase()
        {
            using (MySqlConnection connection = new MySqlConnection(BuildConnectionString(Serveur, Port, User, Pwd)))
            {
                using (MySqlCommand cc = connection.CreateCommand())
                {
                    // The connection is opened after the command is created; the command only
                    // needs it open when it runs.
                    connection.Open();
                    // The database name comes from the "database" key and is wrapped in
                    // backquotes. The character set and collation are fixed here for every table
                    // created later without its own.
                    cc.CommandText = "CREATE DATABASE `{0}` CHARACTER SET 'latin1' COLLATE 'latin1_general_ci';".ToFormatInvariant(Database);
                    cc.ExecuteNonQuery();
                }
            }

            // The property table must exist before the two inserts below. PropName is its primary
            // key, so each property can appear only once. That is why the updater must choose
            // between UPDATE and INSERT.
            ExecuteNonQuery(CommandType.Text,
                            "CREATE TABLE sys_DB_PROPERTIES (PropName nvarchar(50) NOT NULL, Value nvarchar(100) NOT NULL, PRIMARY KEY (PropName)) ENGINE=InnoDB COMMENT='Table des propriétés générales de la base';");

            // A fresh database starts at version "0". The value is stored as text, as
            // FindDatabaseVersion expects.
            ExecuteNonQuery(CommandType.Text,
                            "INSERT sys_DB_PROPERTIES (PropName, Value) VALUES (@propName, @propValue)",
                            new MySqlParameter("@propName", DatabaseVersionPropertyName),
                            new MySqlParameter("@propValue", "0"));

            ExecuteNonQuery(CommandType.Text,
                            "INSERT sys_DB_PROPERTIES (PropName, Value) VALUES (@propName, @propValue)",
                            new MySqlParameter("@propName", DatabaseUpdateDatePropertyName),
                            new MySqlParameter("@propValue", DateTime.Now.ToString(CultureInfo.CurrentCulture)));
        }

        /// <summary>
        /// Only tables in the schema named by Database are listed, including sys_DB_PROPERTIES
        /// itself. A database with no tables gives an empty collection, and the maintenance methods
        /// then do nothing.
        /// </summary>
        private StringCollection GetTableNames()
        {
            DataTable tables = GetDataTable(null,
                                            CommandType.Text,
                                            "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA=@schema;",
                                            new MySqlParameter("@schema", Database));

            //Stockage des noms des tables de la base
            StringCollection tableNames = new StringCollection();
            foreach (DataRow dr in tables.Rows)
            {
                // The names are copied out so that the DataTable is no longer needed while the
                // statements run.
                tableNames.Add(dr["TABLE_NAME"].ToString());
            }
            return tableNames;
        }

        /// <summary>
        /// Optimise la base de données
        /// </summary>
        public void OptimizeDatabase()
        {
            StringCollection tableNames = GetTableNames();
            // One statement is run for each table, in listing order. If one fails, the loop stops
            // there and tables already processed stay processed. The same applies to Repair and
            // Analyse below.
            foreach (string tableName in tableNames)
            {
                ExecuteNonQuery(CommandType.Text,
                                "OPTIMIZE TABLE `{0}`;".ToFormatInvariant(tableName)
                                );
            }
        }

        /// <summary>
        /// Répare les tables en cas d'utilisation de table de type MyISAM
        /// </summary>
        public void RepairDatabase()
        {
            StringCollection tableNames = GetTableNames();
            foreach (string tableName in tableNames)
            {
                ExecuteNonQuery(CommandType.Text,
                                "REPAIR TABLE `{0}`;".ToFormatInvariant(tableName)
                                );
            }
        }

        /// <summary>
        /// Analyse la base de données
        /// </summary>
        public void AnalyseDatabase()
        {
            StringCollection tableNames = GetTableNames();
            foreach (string tableName in tableNames)
            {
                ExecuteNonQuery(CommandType.Text,
                                "ANALYZE TABLE `{0}`;".ToFormatInvariant(tableName)
                                );
            }
        }

        /// <summary>
        /// Construit une chaîne de connexion
        /// </summary>
        /// <param name="sServeur">Nom du serveur de base de données</param>
        /// <param name="sPort">Port à utiliser</param>
        /// <param name="sUser">Utilisateur à utilisé à la connexion</param>
        /// <param name="sPwd">Mot de passe associé à l'utilisateur</param>
        /// <returns>Chaîne de connexion</returns>
        public static string BuildConnectionString(string sServeur, string sPort, string sUser, string sPwd)
        {
            // No database key is included; CreateDatabase relies on this to connect before the
            // database exists.
            return "server={0};port={1};user={2};password={3};".ToFormatInvariant(sServeur, sPort, sUser, sPwd);
        }

        /// <summary>
        /// Construit une chaîne de connexion
        /// </summary>
        /// <param name="sServeur">Nom du serveur de base de données</param>
        /// <param name="sPort">Port à utiliser</param>
        /// <param name="sUser">Utilisateur à utilisé à la connexion</param>
        /// <param name="sPwd">Mot de passe associé à l'utilisateur</param>
        /// <param name="sDatabase">Nom de la base auquel on souhaite se connecter</param>
        /// <returns>Chaîne de connexion</returns>
        public static string BuildConnectionString(string sServeur, string sPort, string sUser, string sPwd, string sDatabase)
        {
            return "server={0};port={1};user={2};password={3};database={4};".ToFormatInvariant(sServeur, sPort, sUser, sPwd, sDatabase);
        }
        #endregion

        #region UTILITIES
        /// <summary>
        /// Ajoute un objet de type chaîne à la collection des paramètres de la commande transactionnelle en cours
        /// </summary>
        /// <param name="valeur">Valeur du paramètre</param>
        public static object FillParameterMySql(string valeur)
        {
            if (string.IsNullOrEmpty(valeur)) return (System.DBNull.Value);
            else
            {
                valeur = valeur.Trim();
                return valeur;
            }
        }

        /// <summary>
        /// Ajoute un objet de type booléen à la collection des paramètres de la commande transactionnelle en cours
        /// </summary>
        /// <param name="valeur">Valeur du paramètre</param>
        public static object FillParameterMySql(bool valeur)
        {
            return valeur;
        }

        /// <summary>
        /// Ajoute un objet de type byte à la collection des paramètres de la commande transactionnelle en cours
        /// </summary>
        /// <param name="valeur">Valeur du paramètre</param>
        public static object FillParameterMySql(byte valeur)
        {
            if (valeur != 0) return valeur;
            else return (System.DBNull.Value);
        }

        /// <summary>
        /// Ajoute un objet de type integer à la collection des paramètres de la commande transactionnelle en cours
        /// </summary>
        /// <param name="valeur">Valeur du paramètre</param>
        public static object FillParameterMySql(int valeur)
        {
            if (valeur != 0) return valeur;
            else return (System.DBNull.Value);
        }

        /// <summary>
        /// Ajoute un objet de type long à la collection des paramètres de la commande transactionnelle en cours
        /// </summary>
        /// <param name="valeur">Valeur du paramètre</param>
        public static object FillParameterMySql(long valeur)
        {
            if (valeur != 0) return valeur;
            else return (System.DBNull.Value);
        }

        /// <summary>
        /// Ajoute un objet de type float à la collection des paramètres de la commande transactionnelle en cours
        /// </summary>
        /// <param name="valeur">Valeur du paramètre</param>
        public static object FillParameterMySql(float valeur)
        {
            // Only an exact zero becomes DBNull. NaN is not equal to 0 and is passed through as a
            // value. The same holds for the double overload.
            if (valeur != 0) return valeur;
            else return (System.DBNull.Value);
        }

        /// <summary>
        /// Ajoute un objet de type double à la collection des paramètres de la commande transactionnelle en cours
        /// </summary>
        /// <param name="valeur">Valeur du paramètre</param>
        public static object FillParameterMySql(double valeur)
        {
            if (valeur != 0) return valeur;
            else return (System.DBNull.Value);
        }

        /// <summary>
        /// Ajoute un objet de type decimal à la collection des paramètres de la commande transactionnelle en cours
        /// </summary>
        /// <param name="valeur">Valeur du paramètre</param>
        public static object FillParameterMySql(decimal valeur)
        {
                if (valeur != 0) return valeur;
                else return (System.DBNull.Value);
        }

        /// <summary>
        /// Ajoute un objet de type DateTime à la collection des paramètres de la commande couranteur
        /// </summary>
        /// <param name="valeur">Valeur du paramètre</param>
        public static object FillParameterMySql(DateTime valeur)
        {
            if (valeur != default(DateTime)) return valeur;
            else return (System.DBNull.Value);
        }
        #endregion
    }
}
