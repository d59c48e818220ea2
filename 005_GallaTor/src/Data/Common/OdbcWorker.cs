/*
 * Parses an ODBC connection string into named parts and hands the ODBC-specific connection and
 * adapter objects to the generic DBWorker machinery. It also offers query overloads typed with
 * OdbcParameter and static helpers that build connection strings. The constructor passes the
 * string to the base and then parses it locally. A later ProcessConnectionString call parses it
 * again and overwrites every extracted property. The query overloads add no logic of their own:
 * each forwards its arguments unchanged to the base method of the same name, with or without a
 * leading event handler and an explicit timeout.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.Odbc;
using System.Text;
using GallaTor.Extensions;

namespace GallaTor.Data.Common
{
    /// <summary>
    /// Base de travail de gestion des flux de données via Odbc
    /// </summary>
    public abstract class OdbcWorker : DBWorker
    {
        /// <summary>
        /// The base receives the ODBC database type and a fixed 60 as its third argument. The local
        /// parse runs only after the base constructor returns. Unlike ProcessConnectionString, this
        /// path has no empty-string check before parsing.
        /// </summary>
        protected OdbcWorker(string sChaineConnexion, string sDatabaseName, string schema)
            : base(DatabaseTypeEnum.ODBC, sChaineConnexion, 60, sDatabaseName, schema)
        {
            // On procède au traitement de la chaine de connexion
            Local_ProcessConnectionString(sChaineConnexion);
        }

        /// <summary>
        /// Each recognised key is read and then removed from the parsed dictionary, so that only
        /// unrecognised keys remain for ComplementChaineConnexion. When a key is absent, the
        /// matching value is set to string.Empty, never left null. Whether keys match regardless of
        /// case depends on the dictionary that ParseConnectionString returns.
        /// </summary>
        private void Local_ProcessConnectionString(string sChaineConnexion)
        {
            var clsOdbcConnectionStringParsed = sChaineConnexion.ParseConnectionString();

            // On identifie le Dsn
            if (clsOdbcConnectionStringParsed.ContainsKey("DSN"))
            {
                this.Dsn = clsOdbcConnectionStringParsed["DSN"];
                clsOdbcConnectionStringParsed.Remove("DSN");
            }
            else
            {
                this.Dsn = string.Empty;
            }
            

            // On identifie le User, attribut User ou Uid si User est vide
            if (clsOdbcConnectionStringParsed.ContainsKey("Uid") | clsOdbcConnectionStringParsed.ContainsKey("User"))
            {
                // When both keys are present, User is applied second and wins. For example,
                // "Uid=a;User=b" leaves the user set to "b".
                if (clsOdbcConnectionStringParsed.ContainsKey("Uid")) this.SetUser(clsOdbcConnectionStringParsed["Uid"]);
                if (clsOdbcConnectionStringParsed.ContainsKey("User")) this.SetUser(clsOdbcConnectionStringParsed["User"]);
                // Both keys are removed whichever one was found, so neither can reach the
                // complement string.
                clsOdbcConnectionStringParsed.Remove("User");
                clsOdbcConnectionStringParsed.Remove("Uid");
            }
            else
            {
                this.SetUser(string.Empty);
            }

            // On identifie le Psswd
            if (clsOdbcConnectionStringParsed.ContainsKey("Pwd"))
            {
                this.SetPassword(clsOdbcConnectionStringParsed["Pwd"]);
                clsOdbcConnectionStringParsed.Remove("Pwd");
            }
            else
            {
                this.SetPassword(string.Empty);
            }

            // On identifie le Driver
            if (clsOdbcConnectionStringParsed.ContainsKey("Driver"))
            {
                this.Driver = clsOdbcConnectionStringParsed["Driver"];
                clsOdbcConnectionStringParsed.Remove("Driver");
            }
            else
            {
                this.Driver = string.Empty;
            }

            // On identifie le fichier de données
            if (clsOdbcConnectionStringParsed.ContainsKey("DBQ"))
            {
                this.DataFile = clsOdbcConnectionStringParsed["DBQ"];
                clsOdbcConnectionStringParsed.Remove("DBQ");
            }
            else
            {
                this.DataFile = string.Empty;
            }

            // On rassemble le reste
            StringBuilder clsComplementBuilder = new StringBuilder();
            // The remaining pairs are rebuilt, each as ";Key=Value" with a leading separator. For
            // example, "DSN=x;Pwd=p;Timeout=5" leaves only Timeout and yields ";Timeout=5". If
            // nothing remains, the result is an empty string. The leading semicolon lets the value
            // be appended straight after Pwd by the five-argument BuildConnectionString.
            foreach (KeyValuePair<string, string> clsPro in clsOdbcConnectionStringParsed)
            {
                // Pairs with a null or empty key are dropped. The output order follows the
                // dictionary's enumeration order.
                if (!string.IsNullOrEmpty(clsPro.Key)) clsComplementBuilder.Append(";" + clsPro.Key + "=" + clsPro.Value);
            }
            this.ComplementChaineConnexion = clsComplementBuilder.ToString();
        }

        /// <summary>
        /// Null and empty strings both raise ArgumentNullException. A valid string is parsed again,
        /// which replaces Dsn, Driver, DataFile, the complement, the user and the password.
        /// </summary>
        protected override void ProcessConnectionString(string sChaineConnexion)
        {
            if(string.IsNullOrEmpty(sChaineConnexion))
            {
                throw new ArgumentNullException("sChaineConnexion");
            }

            // On procéde au traitement de la chaîne de connexion
            Local_ProcessConnectionString(sChaineConnexion);
        }

        #region "Routines effectives de réquisition d'objets Odbc"

        /// <summary>
        /// Sealed, so derived workers cannot swap the provider. The connection is built from
        /// e.ConnectionString rather than from this worker's own string.
        /// </summary>
        protected sealed override void OnDBConnectionNeeded(DBConnectionInitializationEventArgs e)
        {
            if (e == null) throw new ArgumentNullException("e");
            e.Connection = new OdbcConnection(e.ConnectionString);
        }

        /// <summary>
        /// The adapter is created with no select command and no connection attached.
        /// </summary>
        protected sealed override void OnDBDataAdapterNeeded(DBDataAdapterInitializationEventArgs e)
        {
            if (e == null) throw new ArgumentNullException("e");
            e.DataAdapter = new OdbcDataAdapter();
        }

        /// <summary>
        /// Each read returns a new, closed OdbcConnection built from ChaineConnexion. Two reads
        /// never share an instance, and the caller is responsible for opening and disposing it.
        /// </summary>
        public OdbcConnection Connexion
        {
            get
            {
                return new OdbcConnection(this.ChaineConnexion);
            }
        }

        /// <summary>
        /// Set only by the connection-string parse, taken from the Driver key.
        /// </summary>
        public string Driver { get; private set; }

        /// <summary>
        /// Set only by the connection-string parse, taken from the DSN key.
        /// </summary>
        public string Dsn { get; private set; }

        /// <summary>
        /// Holds the unrecognised key/value pairs, each prefixed by ';', or is empty.
        /// </summary>
        public string ComplementChaineConnexion { get; private set; }

        /// <summary>
        /// Set only by the connection-string parse, taken from the DBQ key.
        /// </summary>
        public string DataFile { get; private set; }
        #endregion

        #region "Interrogation SCALAIRE"

        /// <summary>
        /// Typing the params array as OdbcParameter limits callers to ODBC parameters at compile
        /// time. The array is then passed unchanged to the base overload.
        /// </summary>
        public object ExecuteScalar(CommandType eCommandType, string sCommandText, int iTimeout, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteScalar(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Without an explicit timeout, the choice of timeout is left to the base overload.
        /// </summary>
        public object ExecuteScalar(CommandType eCommandType, string sCommandText, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteScalar(eCommandType, sCommandText, oCommandParameters);
        }
        #endregion

        #region "Interrogation NON SCALAIRE"

        /// <summary>
        /// Forwards to the base non-transactional overload, which picks the timeout.
        /// </summary>
        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Same as the overload above, but the caller supplies the timeout.
        /// </summary>
        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, int iTimeout, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Forwards to the base ExecuteNonQuery, which picks the timeout.
        /// </summary>
        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Forwards to the base ExecuteNonQuery with the caller's timeout.
        /// </summary>
        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, int iTimeout, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }
        #endregion

        #region "Interrogation en mode READER"
        /// <summary>
        /// The pOnRead predicate is passed through untouched, so how its return value affects
        /// reading is decided by the base method.
        /// </summary>
        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteReader(eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
        }

        /// <summary>
        /// Same reader forwarding, with the timeout chosen by the base.
        /// </summary>
        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteReader(eCommandType, sCommandText, pOnRead, oCommandParameters);
        }

        #endregion

        #region "Interrogation en mode Dataset"
        /// <summary>
        /// Returns whatever DataSet the base method builds, using the caller's timeout.
        /// </summary>
        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, int iTimeOut, params OdbcParameter[] oCommandParameters)
        {
            return base.GetDataSet(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Forwards to the base GetDataSet, which picks the timeout.
        /// </summary>
        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, params OdbcParameter[] oCommandParameters)
        {
            return base.GetDataSet(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Forwards to the base GetDataTable with the caller's timeout.
        /// </summary>
        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, int iTimeOut, params OdbcParameter[] oCommandParameters)
        {
            return base.GetDataTable(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Forwards to the base GetDataTable, which picks the timeout.
        /// </summary>
        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, params OdbcParameter[] oCommandParameters)
        {
            return base.GetDataTable(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Forwards to the base GetDataRow with the caller's timeout. The row it returns is decided
        /// entirely by the base.
        /// </summary>
        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, int iTimeOut, params OdbcParameter[] oCommandParameters)
        {
            return base.GetDataRow(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Forwards to the base GetDataRow, which picks the timeout.
        /// </summary>
        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, params OdbcParameter[] oCommandParameters)
        {
            return base.GetDataRow(eCommandType, sCommandText, oCommandParameters);
        }
        #endregion

        #region "Interrogation SCALAIRE"

        /// <summary>
        /// The handler overloads mirror the set above, passing the event handler as the first
        /// argument to the matching base method.
        /// </summary>
        public object ExecuteScalar(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteScalar(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Forwards with the handler, leaving the timeout to the base.
        /// </summary>
        public object ExecuteScalar(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteScalar(handler, eCommandType, sCommandText, oCommandParameters);
        }
        #endregion

        #region "Interrogation NON SCALAIRE"

        /// <summary>
        /// Forwards with the handler to the base non-transactional call.
        /// </summary>
        public GallaTor.Data.QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Forwards with the handler and the caller's timeout.
        /// </summary>
        public GallaTor.Data.QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Forwards with the handler to the base ExecuteNonQuery.
        /// </summary>
        public GallaTor.Data.QueryResult ExecuteNonQuery(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Forwards with the handler and the caller's timeout to the base ExecuteNonQuery.
        /// </summary>
        public GallaTor.Data.QueryResult ExecuteNonQuery(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }
        #endregion

        #region "Interrogation en mode READER"
        /// <summary>
        /// Forwards with the handler, the timeout and the read predicate.
        /// </summary>
        public GallaTor.Data.QueryResult ExecuteReader(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteReader(handler, eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
        }

        /// <summary>
        /// Forwards with the handler and the read predicate, leaving the timeout to the base.
        /// </summary>
        public GallaTor.Data.QueryResult ExecuteReader(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params OdbcParameter[] oCommandParameters)
        {
            return base.ExecuteReader(handler, eCommandType, sCommandText, pOnRead, oCommandParameters);
        }

        #endregion

        #region "Interrogation en mode Dataset"
        /// <summary>
        /// Forwards with the handler and the caller's timeout to the base GetDataSet.
        /// </summary>
        public DataSet GetDataSet(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params OdbcParameter[] oCommandParameters)
        {
            return base.GetDataSet(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Forwards with the handler to the base GetDataSet.
        /// </summary>
        public DataSet GetDataSet(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OdbcParameter[] oCommandParameters)
        {
            return base.GetDataSet(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Forwards with the handler and the caller's timeout to the base GetDataTable.
        /// </summary>
        public DataTable GetDataTable(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params OdbcParameter[] oCommandParameters)
        {
            return base.GetDataTable(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Forwards with the handler to the base GetDataTable.
        /// </summary>
        public DataTable GetDataTable(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OdbcParameter[] oCommandParameters)
        {
            return base.GetDataTable(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Forwards with the handler and the caller's timeout to the base GetDataRow.
        /// </summary>
        public DataRow GetDataRow(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params OdbcParameter[] oCommandParameters)
        {
            return base.GetDataRow(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Forwards with the handler to the base GetDataRow.
        /// </summary>
        public DataRow GetDataRow(EventHandler<GallaTor.Data.DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OdbcParameter[] oCommandParameters)
        {
            return base.GetDataRow(handler, eCommandType, sCommandText, oCommandParameters);
        }
        #endregion

        #region "Chaînes de connexion"
        /// <summary>
        /// Values are concatenated as given, with no quoting. For example, ("Base","u","p") yields
        /// "DSN=Base;Uid=u;Pwd=p".
        /// </summary>
        public static string BuildConnectionString(string sDsn, string sUser, string sPwd)
        {
            // Chaine de connexion
            return "DSN=" + sDsn + ";Uid=" + sUser + ";Pwd=" + sPwd;
        }

        /// <summary>
        /// Produces a DSN-only string. Parsing it later leaves the user, password, driver and data
        /// file empty.
        /// </summary>
        public static string BuildConnectionString(string sDsn)
        {
            // Chaîne de connexion instanciation
            return "DSN=" + sDsn;
        }

        /// <summary>
        /// The driver name is wrapped in braces, and sComplement is appended directly after the
        /// password, so it must carry its own leading ';'. For example, ("X","a.db","u","p",";K=V")
        /// yields "Driver={X};DBQ=a.db;User=u;Pwd=p;K=V".
        /// </summary>
        public static string BuildConnectionString(string sDriver, string sDataFile, string sUser, string sPwd, string sComplement)
        {
            // Chaîne de connexion instanciation
            return "Driver={" + sDriver + "};DBQ=" + sDataFile + ";User=" + sUser + ";Pwd=" + sPwd + sComplement;
        }
        #endregion
    }
}
