namespace GallaTor.Data.PostgreSql
{
    using System;
    using System.Collections.Specialized;
    using System.Data;
    using System.Data.Common;

    using Common;
    using Npgsql;
    using GallaTor.Extensions;

    /// <summary>
    /// Classe de base pour les appels PostgreSql
    /// </summary>
    /// <seealso cref="GallaTor.Data.Common.DBWorker" />
    public abstract class PostgreSqlWorker : DBWorker
    {
        #region Constructeurs
        /// <summary>
        /// The base worker is given a fixed timeout of 60 and an empty string argument; only the
        /// connection string and schema vary per instance.
        /// </summary>
        protected PostgreSqlWorker(string sChaineConnexion, string schema)
            : base(DatabaseTypeEnum.PostgreSql, sChaineConnexion,60,string.Empty, schema)
        {
            // An empty connection string is rejected here, before it is parsed, so no partly
            // initialised worker is created.
            if (string.IsNullOrEmpty(sChaineConnexion))
            {
                throw new ArgumentNullException("sChaineConnexion");
            }

            // The base constructor receives the connection string, and it is then parsed again
            // here to fill the server, port and credential fields.
            this.Local_ProcessConnectionString(sChaineConnexion);
        }
        #endregion

        #region Méthodes privées

        /// <summary>
        /// Traite la chaine de connexion par defaut
        /// </summary>
        /// <param name="sChaineConnexion">chaine de connexiion</param>
        private void Local_ProcessConnectionString(string sChaineConnexion)
        {
            // The base parsing runs first, so the values found here overwrite anything the base
            // has set for the same keys.
            base.ProcessConnectionString(sChaineConnexion);
            // A plain split on ';' means a value that itself contains ';' is cut short; a value
            // keeps any '=' after the first.
            string[] tokens = sChaineConnexion.Split(";".ToCharArray());
            for (int i = 0; i <= tokens.Length - 1; i++)
            {
                // A token without '=' gives a one-element array; that only matches no case, but a
                // key like "Server" with nothing after it throws an index error on subtoken[1].
                string[] subtoken = tokens[i].Split("=".ToCharArray(), 2);
                // Keys must match case and spacing exactly; "server" or "UserId" are silently
                // ignored, as are keys not listed.
                switch (subtoken[0])
                {
                    case "Server":
                        this.Serveur = subtoken[1];
                        break;
                    case "Database":
                        // The database name goes through the base setter and into the Database
                        // property of this class, which CreateDatabase reads.
                        this.SetDatabaseName(subtoken[1]);
                        this.Database = subtoken[1];
                        break;
                    case "Port":
                        this.Port = subtoken[1];
                        break;
                    case "User Id":
                        this.SetUser(subtoken[1]);
                        break;
                    case "Password":
                        this.SetPassword(subtoken[1]);
                        break;
                }
            }
        }
        #endregion

        #region Surcharges

        /// <summary>
        /// Traite la chaine de connexion par defaut
        /// </summary>
        /// <param name="sChaineConnexion">chaine de connexiion</param>
        protected override void ProcessConnectionString(string sChaineConnexion)
        {
            // Overrides repeat the empty check because the base may call this method with a string
            // that was not checked yet.
            if (string.IsNullOrEmpty(sChaineConnexion))
            {
                throw new ArgumentNullException("sChaineConnexion");
            }

            this.Local_ProcessConnectionString(sChaineConnexion);
        }

        /// <summary>
        /// Methode appelée quand on a besoin d'un <see cref="DbConnection"/>
        /// </summary>
        /// <param name="e">Evenement</param>
        protected sealed override void OnDBConnectionNeeded(DBConnectionInitializationEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException("e");
            }
            // Connections are always Npgsql ones built from the string supplied in the event
            // arguments.
            e.Connection = new NpgsqlConnection(e.ConnectionString);
        }

        /// <summary>
        /// Methode appelée quand on a besoin d'un <see cref="DbDataAdapter"/>
        /// </summary>
        /// <param name="e">Evenement</param>
        protected sealed override void OnDBDataAdapterNeeded(DBDataAdapterInitializationEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException("e");
            }

            // The adapter is created without a command; the caller must assign its select command
            // before filling.
            e.DataAdapter = new NpgsqlDataAdapter();
        }
        #endregion

        #region Propriétés
        /// <summary>
        /// Serveur PostgreSql utilisé
        /// </summary>
        public string Serveur { get; private set; }

        /// <summary>
        /// Port PostgreSql utilisé
        /// </summary>
        public string Port { get; private set; }

        /// <summary>
        /// Nom de la base utilisée
        /// </summary>
        public string Database { get; private set; }

        #endregion

        #region Surcharges spécifiques à la bas

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand et renvoi une valeur unique (la premiere colonne de la premiere ligne)
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeout">Timeout spécifique pour cette commande</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le premier champs de la requête ou <b>null</b> sil renvoi <see cref="DBNull"/></returns>
        [CLSCompliant(false)]
        public object ExecuteScalar(CommandType eCommandType, string sCommandText, int iTimeout, params NpgsqlParameter[] oCommandParameters)
        {
            // These overloads only narrow the parameter type to NpgsqlParameter and forward
            // unchanged, so all behaviour lives in the base worker.
            return base.ExecuteScalar(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand et renvoi une valeur unique (la premiere colonne de la premiere ligne)
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le premier champs de la requête ou <b>null</b> sil renvoi <see cref="DBNull"/></returns>
        [CLSCompliant(false)]
        public object ExecuteScalar(CommandType eCommandType, string sCommandText, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteScalar(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand  avec des paramètres dont la connexion s'éffectue en dehors de toute
        /// transaction (Pas de <see cref="DBWorker.BeginTransaction()"/>)
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeout">Timeout spécifique pour cette commande</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>le résultat de la query comprenant le nb d'enregistrement affectés et le lastInsertId de la requête si il y en a un</returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, int iTimeout, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand  avec des paramètres dont la connexion s'éffectue en dehors de toute
        /// transaction (Pas de <see cref="DBWorker.BeginTransaction()"/>)
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>le résultat de la query comprenant le nb d'enregistrement affectés et le lastInsertId de la requête si il y en a un</returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand  avec des paramètres à l'aide d'une éventuelle transaction
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>le résultat de la query comprenant le nb d'enregistrement affectés et le lastInsertId de la requête si il y en a un</returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand  avec des paramètres à l'aide d'une éventuelle transaction
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeout">Timeout spécifique pour cette commande</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>le résultat de la query comprenant le nb d'enregistrement affectés et le lastInsertId de la requête si il y en a un</returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, int iTimeout, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand  avec des paramètres à l'aide d'une éventuelle transaction
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeout">Timeout spécifique pour cette commande</param>
        /// <param name="pOnRead">
        /// Methode passée en parametre et exécutée apres chaque lecture d'enregistrement, pour
        /// permettre l'intercation avec les données retournées
        /// </param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>
        /// Résultat de la requête contenant un objet DataReader/// permettant la lecture des enregistrements et un lastInsertId de la requête si il y en a un
        /// </returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteReader(eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand  avec des paramètres à l'aide d'une éventuelle transaction
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="pOnRead">
        /// Methode passée en parametre et exécutée apres chaque lecture d'enregistrement, pour
        /// permettre l'intercation avec les données retournées
        /// </param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>
        /// Résultat de la requête contenant un objet DataReader/// permettant la lecture des enregistrements et un lastInsertId de la requête si il y en a un
        /// </returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteReader(eCommandType, sCommandText, pOnRead, oCommandParameters);
        }

        /// <summary>
        /// Methode qui exécute une requête SQL basée sur NpgsqlCommand  avec des paramètres et  retourne un DataSet
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeOut">Timeout spécifique pour cette commande</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le dataset représentant le résultat de la commande ou <b>null</b> si il n'y a pas de resultat renvoyé.</returns>
        [CLSCompliant(false)]
        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, int iTimeOut, params NpgsqlParameter[] oCommandParameters)
        {
            return base.GetDataSet(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Methode qui exécute une requête SQL basée sur NpgsqlCommand  avec des paramètres et  retourne un DataSet
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le dataset représentant le résultat de la commande ou <b>null</b> si il n'y a pas de resultat renvoyé.</returns>
        [CLSCompliant(false)]
        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, params NpgsqlParameter[] oCommandParameters)
        {
            return base.GetDataSet(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Methode qui exécute une requête SQL basée sur NpgsqlCommand  avec des paramètres et  retourne un DataTable représentant le premier résultat renvoyé
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeOut">Timeout spécifique pour cette commande</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le datatable représentant le résultat de la commande ou <b>null</b> si il n'y a pas de resultat renvoyé.</returns>
        [CLSCompliant(false)]
        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, int iTimeOut, params NpgsqlParameter[] oCommandParameters)
        {
            return base.GetDataTable(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Methode qui exécute une requête SQL basée sur NpgsqlCommand  avec des paramètres et  retourne un DataTable représentant le premier résultat renvoyé
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le datatable représentant le résultat de la commande ou <b>null</b> si il n'y a pas de resultat renvoyé.</returns>
        [CLSCompliant(false)]
        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, params NpgsqlParameter[] oCommandParameters)
        {
            return base.GetDataTable(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Methode qui exécute une requête SQL basée sur NpgsqlCommand  avec des paramètres et  retourne le premier DataRow de la première DataTable représentant le premier résultat renvoyé
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeOut">Timeout spécifique pour cette commande</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le datarow représentant le résultat de la commande ou <b>null</b> si il n'y a pas de resultat renvoyé.</returns>
        [CLSCompliant(false)]
        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, int iTimeOut, params NpgsqlParameter[] oCommandParameters)
        {
            return base.GetDataRow(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Methode qui exécute une requête SQL basée sur NpgsqlCommand  avec des paramètres et  retourne le premier DataRow de la première DataTable représentant le premier résultat renvoyé
        /// </summary>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le datarow représentant le résultat de la commande ou <b>null</b> si il n'y a pas de resultat renvoyé.</returns>
        [CLSCompliant(false)]
        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, params NpgsqlParameter[] oCommandParameters)
        {
            return base.GetDataRow(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand et renvoi une valeur unique (la premiere colonne de la premiere ligne)
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeout">Timeout spécifique pour cette commande</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le premier champs de la requête ou <b>null</b> sil renvoi <see cref="DBNull"/></returns>
        [CLSCompliant(false)]
        public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteScalar(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand et renvoi une valeur unique (la premiere colonne de la premiere ligne)
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le premier champs de la requête ou <b>null</b> sil renvoi <see cref="DBNull"/></returns>
        [CLSCompliant(false)]
        public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteScalar(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand  avec des paramètres dont la connexion s'éffectue en dehors de toute transaction
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeout">Timeout spécifique pour cette commande</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>le résultat de la query comprenant le nb d'enregistrement affectés et le lastInsertId de la requête si il y en a un</returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand  avec des paramètres dont la connexion s'éffectue en dehors de toute transaction
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>le résultat de la query comprenant le nb d'enregistrement affectés et le lastInsertId de la requête si il y en a un</returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand  avec des paramètres à l'aide d'une éventuelle transaction
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>le résultat de la query comprenant le nb d'enregistrement affectés et le lastInsertId de la requête si il y en a un</returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand  avec des paramètres à l'aide d'une éventuelle transaction
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeout">Timeout spécifique pour cette commande</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>le résultat de la query comprenant le nb d'enregistrement affectés et le lastInsertId de la requête si il y en a un</returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand  avec des paramètres à l'aide d'une éventuelle transaction
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeout">Timeout spécifique pour cette commande</param>
        /// <param name="pOnRead">
        /// Methode passée en paramètre et exécutée après chaque lecture d'enregistrement, pour
        /// permettre l'intercation avec les données retournées
        /// </param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>
        /// Résultat de la requête contenant un objet DataReader permettant la lecture des
        /// enregistrements et un lastInsertId de la requête si il y en a un
        /// </returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteReader(handler, eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
        }

        /// <summary>
        /// Methode pour exécuter une requête SQL basée sur NpgsqlCommand  avec des paramètres à l'aide d'une éventuelle transaction
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="pOnRead">
        /// Methode passée en paramètre et exécutée après chaque lecture d'enregistrement, pour
        /// permettre l'intercation avec les données retournées
        /// </param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>
        /// Résultat de la requête contenant un objet DataReader permettant la lecture des
        /// enregistrements et un lastInsertId de la requête si il y en a un
        /// </returns>
        [CLSCompliant(false)]
        public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params NpgsqlParameter[] oCommandParameters)
        {
            return base.ExecuteReader(handler, eCommandType, sCommandText, pOnRead, oCommandParameters);
        }

        /// <summary>
        /// Methode qui exécute une requête SQL basée sur NpgsqlCommand  avec des paramètres et retourne un DataSet
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeOut">Timeout spécifique pour cette commande</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le dataset représentant le résultat de la commande ou <b>null</b> si il n'y a pas de resultat renvoyé.</returns>
        [CLSCompliant(false)]
        public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params NpgsqlParameter[] oCommandParameters)
        {
            return base.GetDataSet(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Methode qui exécute une requête SQL basée sur NpgsqlCommand  avec des paramètres et retourne un DataSet
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le dataset représentant le résultat de la commande ou <b>null</b> si il n'y a pas de resultat renvoyé.</returns>
        [CLSCompliant(false)]
        public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params NpgsqlParameter[] oCommandParameters)
        {
            return base.GetDataSet(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Methode qui exécute une requête SQL basée sur NpgsqlCommand  avec des paramètres et retourne un
        /// DataTable représentant le premier résultat renvoyé
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeOut">Timeout spécifique pour cette commande</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le datatable représentant le résultat de la commande ou <b>null</b> si il n'y a pas de resultat renvoyé.</returns>
        [CLSCompliant(false)]
        public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params NpgsqlParameter[] oCommandParameters)
        {
            return base.GetDataTable(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Methode qui exécute une requête SQL basée sur NpgsqlCommand  avec des paramètres et retourne un
        /// DataTable représentant le premier résultat renvoyé
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le datatable représentant le résultat de la commande ou <b>null</b> si il n'y a pas de resultat renvoyé.</returns>
        [CLSCompliant(false)]
        public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params NpgsqlParameter[] oCommandParameters)
        {
            return base.GetDataTable(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Methode qui exécute une requête SQL basée sur NpgsqlCommand  avec des paramètres et
        /// retourne le premier DataRow de la première DataTable représentant le premier résultat renvoyé
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="iTimeOut">Timeout spécifique pour cette commande</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le datarow représentant le résultat de la commande ou <b>null</b> si il n'y a pas de resultat renvoyé.</returns>
        [CLSCompliant(false)]
        public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params NpgsqlParameter[] oCommandParameters)
        {
            return base.GetDataRow(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Methode qui exécute une requête SQL basée sur NpgsqlCommand  avec des paramètres et
        /// retourne le premier DataRow de la première DataTable représentant le premier résultat renvoyé
        /// </summary>
        /// <param name="handler">Handler appelé par l'évènement <see cref="DBWorker.BusyStateChanged"/></param>
        /// <param name="eCommandType">Type de commande(A priori <see cref="CommandType.Text"/>)</param>
        /// <param name="sCommandText">Commande SQL</param>
        /// <param name="oCommandParameters">Paramètres (Optionnels)</param>
        /// <returns>Le datarow représentant le résultat de la commande ou <b>null</b> si il n'y a pas de resultat renvoyé.</returns>
        [CLSCompliant(false)]
        public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params NpgsqlParameter[] oCommandParameters)
        {
            return base.GetDataRow(handler, eCommandType, sCommandText, oCommandParameters);
        }
        #endregion
        #region Méthodes liées à PostgreSql
        /// <summary>
        /// Création d'une base (Nécessite les droits nécessaires)
        /// </summary>
        public void CreateDatabase()
        {
            // Connects without a database name, because the target database does not exist before
            // this call.
            using (var dbCnx = new NpgsqlConnection(BuildConnectionString(this.Serveur, this.Port, this.User, this.Pwd)))
            {
                dbCnx.Open();
                using (var dbCommand = dbCnx.CreateCommand())
                {
                    // The database name is spliced in between double quotes without escaping.
                    dbCommand.CommandText = "CREATE DATABASE \"{0}\";".ToFormatInvariant(this.Database);
                    dbCommand.ExecuteNonQuery();
                }

                // The property table and its rows go into the new database.
                dbCnx.ChangeDatabase(this.Database);

                using (var dbCommand2 = dbCnx.CreateCommand())
                {
                    dbCommand2.CommandText = "CREATE TABLE sys_DB_PROPERTIES (PropName varchar(50) NOT NULL, Value varchar(100) NOT NULL, PRIMARY KEY (PropName));";
                    dbCommand2.ExecuteNonQuery();
                }

                using (var dbCommand3 = dbCnx.CreateCommand())
                {
                    // The version starts at "0" so the first upgrade step sees a stored version to
                    // update.
                    dbCommand3.CommandText = "INSERT INTO sys_DB_PROPERTIES (PropName, Value) VALUES (@propName, @propValue)";
                    dbCommand3.Parameters.AddWithValue("propName", this.DatabaseVersionPropertyName);
                    dbCommand3.Parameters.AddWithValue("propValue", "0");
                    dbCommand3.ExecuteNonQuery();
                }

                using (var dbCommand4 = dbCnx.CreateCommand())
                {
                    // DateTime.Now is written in the current culture, like the updater, as the
                    // worker reads it back.
                    dbCommand4.CommandText = "INSERT INTO sys_DB_PROPERTIES (PropName, Value) VALUES (@propName, @propValue)";
                    dbCommand4.Parameters.AddWithValue("propName", this.DatabaseUpdateDatePropertyName);
                    dbCommand4.Parameters.AddWithValue("propValue", DateTime.Now.ToString(System.Globalization.CultureInfo.CurrentCulture));
                    dbCommand4.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Recupere le nom des tables
        /// </summary>
        /// <returns>Liste de noms de tables</returns>
        public StringCollection GetTableNames()
        {

            // Without a schema filter this returns tables from every schema visible to the user,
            // system catalogs included.
            var dt = this.GetDataTable(null, CommandType.Text, "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES;");
            var tbNames = new StringCollection();
            // dt is used without a null check; the summaries state that GetDataTable may return
            // null when no result comes back.
            foreach (DataRow dr in dt.Rows)
            {
                tbNames.Add(dr["TABLE_NAME"].ToString());
            }
            return tbNames;
        }

        /// <summary>
        /// Recupere le nom des tables suivant un schema
        /// </summary>
        /// <param name="schema">le schema </param>
        /// <returns>Liste de noms de tables</returns>
        public StringCollection GetTableNames(string schema)
        {
            // A null schema is sent as an empty string so the parameter always has a value; that
            // matches no table, giving an empty list.
            var dt = this.GetDataTable(null, CommandType.Text, "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA=@schema;", new NpgsqlParameter("schema", schema ?? string.Empty));
            var tbNames = new StringCollection();
            foreach (DataRow dr in dt.Rows)
            {
                tbNames.Add(dr["TABLE_NAME"].ToString());
            }
            return tbNames;
        }

        /// <summary>
        /// Construit une chaine de connexion au serveur
        /// </summary>
        /// <param name="sServeur">Serveur utilisé</param>
        /// <param name="sPort">port utilisé</param>
        /// <param name="sUser">Utilisateur</param>
        /// <param name="sPwd">mot de passe</param>
        /// <param name="sDatabase">base utilisée</param>
        /// <returns>chaine de connexion</returns>
        public static string BuildConnectionString(string sServeur, string sPort, string sUser, string sPwd, string sDatabase)
        {
            // Values are inserted as they are; a ';' inside any of them breaks the key=value
            // layout that Local_ProcessConnectionString expects.
            return "Server={0};Port={1};User Id={2};Password={3};Database={4};".ToFormatInvariant(sServeur, sPort, sUser, sPwd, sDatabase);
        }

        /// <summary>
        /// Construit une chaine de connexion au serveur
        /// </summary>
        /// <param name="sServeur">Serveur utilisé</param>
        /// <param name="sPort">port utilisé</param>
        /// <param name="sUser">Utilisateur</param>
        /// <param name="sPwd">mot de passe</param>
        /// <returns>chaine de connexion</returns>
        public static string BuildConnectionString(string sServeur, string sPort, string sUser, string sPwd)
        {
            // Omits the database key so the connection reaches the server itself, as
            // CreateDatabase needs.
            return "Server={0};Port={1};User Id={2};Password={3}".ToFormatInvariant(sServeur, sPort, sUser, sPwd);
        }
        #endregion

        #region Fonctions utilitaires

        /// <summary>
        /// Fonction utilitaire pour la gestion du <see cref="System.DBNull"/>
        /// </summary>
        /// <param name="valeur">Chaine de caractères en entrée</param>
        /// <returns><see cref="System.DBNull"/> si la chaine est vide,sinon la valeur</returns>
        public static object FillParameterPostgreSql(string valeur)
        {
            // Null and "" both become DBNull; a whitespace-only string is not empty, so it is
            // trimmed and sent as "".
            if (string.IsNullOrEmpty(valeur))
            {
                return DBNull.Value;
            }

            valeur = valeur.Trim();

            return valeur;
        }

        /// <summary>
        /// Fonction utilitaire pour la gestion du <see cref="System.DBNull"/>
        /// </summary>
        /// <param name="valeur">Booleen en entrée</param>
        /// <returns>la valeur</returns>
        public static object FillParameterPostgreSql(bool valeur)
        {
            // A bool has no empty value, so false is stored as false rather than as null.
            return valeur;
        }

        /// <summary>
        /// Fonction utilitaire pour la gestion du <see cref="System.DBNull"/>
        /// </summary>
        /// <param name="valeur">Entier en entrée</param>
        /// <returns><see cref="System.DBNull"/> si 0,sinon la valeur</returns>
        public static object FillParameterPostgreSql(byte valeur)
        {
            // Zero is treated as "no value", so a genuine 0 can never be stored through these
            // helpers; it always becomes NULL.
            if (valeur == 0)
            {
                return DBNull.Value;
            }

            return valeur;
        }

        /// <summary>
        /// Fonction utilitaire pour la gestion du <see cref="System.DBNull"/>
        /// </summary>
        /// <param name="valeur">Entier en entrée</param>
        /// <returns><see cref="System.DBNull"/> si 0,sinon la valeur</returns>
        public static object FillParameterPostgreSql(int valeur)
        {
            if (valeur == 0)
            {
                return DBNull.Value;
            }

            return valeur;
        }

        /// <summary>
        /// Fonction utilitaire pour la gestion du <see cref="System.DBNull"/>
        /// </summary>
        /// <param name="valeur">Entier en entrée</param>
        /// <returns><see cref="System.DBNull"/> si 0,sinon la valeur</returns>
        public static object FillParameterPostgreSql(long valeur)
        {
            if (valeur == 0)
            {
                return DBNull.Value;
            }

            return valeur;
        }

        /// <summary>
        /// Fonction utilitaire pour la gestion du <see cref="System.DBNull"/>
        /// </summary>
        /// <param name="valeur">Réel en entrée</param>
        /// <returns><see cref="System.DBNull"/> si 0,sinon la valeur</returns>
        public static object FillParameterPostgreSql(float valeur)
        {
            // Same zero-to-null rule for float, with -0.0 also equal to 0 and mapped to DBNull.
            if (valeur == 0)
            {
                return DBNull.Value;
            }

            return valeur;
        }


        /// <summary>
        /// Fonction utilitaire pour la gestion du <see cref="System.DBNull"/>
        /// </summary>
        /// <param name="valeur">Réel en entrée</param>
        /// <returns><see cref="System.DBNull"/> si 0,sinon la valeur</returns>
        public static object FillParameterPostgreSql(double valeur)
        {
            if (valeur == 0)
            {
                return DBNull.Value;
            }

            return valeur;
        }

        /// <summary>
        /// Fonction utilitaire pour la gestion du <see cref="System.DBNull"/>
        /// </summary>
        /// <param name="valeur">Décimal en entrée</param>
        /// <returns><see cref="System.DBNull"/> si 0,sinon la valeur</returns>
        public static object FillParameterPostgreSql(decimal valeur)
        {
            if (valeur == 0)
            {
                return DBNull.Value;
            }

            return valeur;
        }

        /// <summary>
        /// Fonction utilitaire pour la gestion du <see cref="System.DBNull"/>
        /// </summary>
        /// <param name="valeur">Date en entrée</param>
        /// <returns><see cref="System.DBNull"/> si la date est 01/01/01,sinon la valeur</returns>
        public static object FillParameterPostgreSql(DateTime valeur)
        {
            // default(DateTime) is 0001-01-01 00:00; only that exact value maps to NULL, and any
            // time of day on that date is kept.
            if (valeur == new DateTime())
            {
                return DBNull.Value;
            }

            return valeur;
        }

        #endregion
    }
}
