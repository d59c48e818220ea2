using GallaTor.Data.Common;
using GallaTor.Extensions;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Globalization;
using Microsoft.Data.SqlClient;

namespace GallaTor.Data.SqlServer
{
    /// <summary>
    /// Classe de base pour les liens de données sur une base Sql Server
    /// </summary>
    public abstract class SqlServerWorker : DBWorker
    {
        /// <summary>
        /// Informations sur le serveur SqlServer
        /// </summary>
        /// <remarks>
        /// http://technet.microsoft.com/fr-fr/library/ms187887(SQL.120).aspx
        /// </remarks>
        protected Dictionary<string, string> ServerOptions;

        /// <summary>
        /// Constructeur
        /// </summary>
        /// <param name="sChaineConnexion">Chaîne de connexion à utiliser pour se connecter à la base de données</param>
        /// <param name="sDatabaseName">Nom de la base de données, utilisé pour vérifier que la cible de la chaîne de connexion est correcte, et donc éviter des catastrophes lors des mises à jour</param>
        protected SqlServerWorker(string sChaineConnexion, string sDatabaseName, string schema)
            : base(DatabaseTypeEnum.SqlServer, sChaineConnexion, 60, sDatabaseName, schema)
        {
            // The private non-virtual method is called here so that an override of
            // ProcessConnectionString in a subclass is not run before that subclass's own
            // constructor has executed.
            this.Local_ProcessConnectionString(sChaineConnexion);
        }

        /// <summary>
        /// En fonction de la chaîne de connexion transmise, la déconstruit pour mettre à jour les différents paramètres d'une connexion à une base Sql Server
        /// </summary>
        /// <param name="sChaineConnexion">Chaîne de connexion à analyser</param>
        private void Local_ProcessConnectionString(string sChaineConnexion)
        {
            base.ProcessConnectionString(sChaineConnexion);
            // The string is split on ';' and then each part on its first '=', so a value may
            // itself contain '='. An empty segment, such as one left by a trailing ';', gives an
            // empty key that matches no case and is skipped.
            string[] oChaineConnexionSplit = sChaineConnexion.Split(";".ToCharArray());
            string sUser = string.Empty;

            for (int i = 0; i <= oChaineConnexionSplit.Length - 1; i++)
            {
                string[] oArgumentConnexionSplit = oChaineConnexionSplit[i].Split("=".ToCharArray(), 2);
                string sClehParametre = oArgumentConnexionSplit[0];
                // Keys are matched exactly and case-sensitively, with no trimming. "server", "
                // Server" or synonyms such as "Data Source" are silently ignored, and the matching
                // properties keep their previous values.
                switch (sClehParametre)
                {
                    case "Server":
                        // Splits "host\instance" into its two parts. For example "srv\SQLEXPRESS"
                        // gives Serveur "srv" and InstanceSqlServer "SQLEXPRESS". With no
                        // backslash the instance is empty, and with more than one backslash it is
                        // also left empty.
                        string[] statement = oArgumentConnexionSplit[1].Split("\\".ToCharArray());
                        this.Serveur = statement[0];
                        this.InstanceSqlServer = (statement.Length == 2 ? statement[1] : string.Empty);
                        break;
                    case "Database":
                        this.Database = oArgumentConnexionSplit[1];
                        break;
                    case "Trusted_Connection":
                        // "True"/"Yes"/"Sspi" and "False"/"No" are accepted in any casing. Any
                        // other text goes to bool.Parse, which throws FormatException.
                        switch (oArgumentConnexionSplit[1].ToLowerInvariant())
                        {
                            case "true":
                            case "yes":
                            case "sspi":
                                this.TrustedConnection = true;
                                break;
                            case "false":
                            case "no":
                                this.TrustedConnection = false;
                                break;
                            default:
                                this.TrustedConnection = bool.Parse(oArgumentConnexionSplit[1]);
                                break;
                        }
                        break;
                    case "User":
                        sUser = oArgumentConnexionSplit[1];
                        break;
                    case "Pwd":
                        this.SetPassword(oArgumentConnexionSplit[1]);
                        break;
                    case "AttachDbFilename":
                        this.AttachDatabaseFileName = oArgumentConnexionSplit[1];
                        break;
                }
            }
            // SetUser runs after the loop so that TrustedConnection is already known whatever the
            // order of the keys. The user is empty when no "User" key was present.
            this.SetUser(sUser, this.TrustedConnection);
        }

        /// <summary>
        /// En fonction de la chaîne de connexion transmise, la déconstruit pour mettre à jour les différents paramètres d'une connexion à une base Sql Server
        /// </summary>
        /// <param name="sChaineConnexion">Chaîne de connexion à analyser</param>
        protected override void ProcessConnectionString(string sChaineConnexion)
        {
            // An empty string is rejected too, with ArgumentNullException rather than
            // ArgumentException.
            if (string.IsNullOrEmpty(sChaineConnexion)) throw new ArgumentNullException("sChaineConnexion");
            this.Local_ProcessConnectionString(sChaineConnexion);
        }

        /// <summary>
        /// Gère la création d'une connexion à la base de données en fonction de sa nature
        /// </summary>
        /// <param name="e">données liées à l'événement</param>
        protected sealed override void OnDBConnectionNeeded(DBConnectionInitializationEventArgs e)
        {
            if (e == null) { throw new ArgumentNullException("e"); }
            e.Connection = new SqlConnection(e.ConnectionString);
        }

        /// <summary>
        /// Gère la création d'un adaptateur de données en fonction de sa nature
        /// </summary>
        /// <param name="e">données liées à l'événement</param>
        protected sealed override void OnDBDataAdapterNeeded(DBDataAdapterInitializationEventArgs e) {
            if (e == null) { throw new ArgumentNullException("e"); }
            e.DataAdapter = new SqlDataAdapter();
        }

        /// <summary>
        /// En fonction de la base de données liée, retourne le numéro de version du modèle de données compatible
        /// </summary>
        /// <returns>Version de la base</returns>
        protected override DBVersion FindDatabaseVersion() {
            // Reads a database-level extended property (class 0). When the property does not exist
            // the query returns no row, ExecuteScalar yields null, and the default DBVersion is
            // returned instead of failing.
            object dbResult = this.ExecuteScalar(CommandType.Text, "SELECT value FROM sys.extended_properties WHERE ((name=@name) and (class=0) and (class_desc='DATABASE'))", new SqlParameter("@name", this.DatabaseVersionPropertyName));
            return (dbResult == null ? default(DBVersion) : new DBVersion(dbResult.ToString().ToInt()));
        }

        /// <summary>
        /// En fonction de la base de données liée, retourne la date de mise à jour
        /// </summary>
        /// <returns>Date de mise à jour</returns>
        protected override DateTime FindDatabaseUpdateDate() {
            object dbResult = this.ExecuteScalar(CommandType.Text, "SELECT value FROM sys.extended_properties WHERE ((name=@name) and (class=0) and (class_desc='DATABASE'))", new SqlParameter("@name", this.DatabaseUpdateDatePropertyName));
            // The stored value is parsed with the current culture, so it must have been written in
            // a format that this culture reads back. DateTime.MinValue stands for "no update date
            // recorded".
            return (dbResult == null ? DateTime.MinValue : dbResult.ToString().ToDateTime(CultureInfo.CurrentCulture));
        }

        /// <summary>
        /// Obtient l'addresse de la connexion
        /// </summary>
        /// <value>Addresse du serveur</value>
        public string Serveur { get; private set; }

        /// <summary>
        /// Obtient l'instance du serveur sur laquelle la base est hébergée
        /// </summary>
        /// <value>instance du serveur</value>
        public string InstanceSqlServer { get; private set; }

        /// <summary>
        /// Obtient la base de données liée
        /// </summary>
        /// <value>nom de la base de données</value>
        public string Database { get; private set; }

        /// <summary>
        /// Propriété non comptabible avec .NetStandard 2.0 - Elle est non implémentée
        /// </summary>
        [Obsolete("Propriété non comptabible avec .NetStandard 2.0 - Elle est non implémentée")]
        public string UserDomaine => throw new NotImplementedException();

        /// <summary>
        /// Obtient une valeur indiquant si la connexion est sécurisée ou pas
        /// </summary>
        /// <value>true si la connexion est sécurisée, false sinon</value>
        public bool TrustedConnection { get; private set; }

        /// <summary>
        /// Obtient le nom du fichier de la base de données
        /// </summary>
        /// <value>nom du fichier de la base de données</value>
        public string AttachDatabaseFileName { get; private set; }

        /// <summary>
        /// Retourne une DataTable contenant la liste des options de la base de données
        /// </summary>
        private void LoadServerOptions() {
            // DBCC USEROPTIONS returns the SET options of the current session as "Set
            // Option"/"Value" rows. They are loaded once and cached for the life of this instance,
            // so later changes to the session options are not seen.
            DataTable dt = this.GetDataTable(CommandType.Text, "DBCC USEROPTIONS;");
            this.ServerOptions = new Dictionary<string, string>();
            foreach (DataRow dr in dt.Rows) {
                // Dictionary.Add throws if an option name appears twice in the result.
                this.ServerOptions.Add(dr["Set Option"].ToString(), dr["Value"].ToString());
            }
        }

        /// <summary>
        /// Retourne le format de date utilisé par le moteur de base de données
        /// </summary>
        public string ServerDefaultDateFormat {
            get {
                // Options are loaded lazily on first access. Both properties share the same cache,
                // so only one round trip is made.
                if (this.ServerOptions == null) {
                    this.LoadServerOptions();
                }
                string sValue;
                if (this.ServerOptions.TryGetValue("dateformat", out sValue)) {
                    return sValue;
                }
                // The resource message takes one placeholder {0}, filled here with the name of the
                // missing option.
                throw new InvalidOperationException(CB_Data_SqlServer.SqlServerWorker_Options_InvalidOperationException.ToFormatInvariant("le format de date"));
            }
        }

        /// <summary>
        /// Retourne la langue utilisée par défaut, côté serveur
        /// </summary>
        public string ServerDefaultLanguage {
            get {
                if (this.ServerOptions == null) {
                    this.LoadServerOptions();
                }
                string sValue;
                if (this.ServerOptions.TryGetValue("language", out sValue)) {
                    return sValue;
                }
                // Same rule as for the date format: a missing "language" option is an error, not
                // an empty value.
                throw new InvalidOperationException(CB_Data_SqlServer.SqlServerWorker_Options_InvalidOperationException.ToFormatInvariant("la langue"));
            }
        }

        /// <summary>
        /// Encode une date pour l'adapter au moteur de la base de données utilisé
        /// </summary>
        /// <param name="year">Année à encoder</param>
        /// <param name="month">Mois à encoder</param>
        /// <param name="day">Jour à encoder</param>
        /// <param name="hour">Heure à encoder</param>
        /// <param name="minute">Minute à encoder</param>
        /// <param name="second">Seconde à encoder</param>
        /// <returns>Date encodée pour le moteur</returns>
        public string FormatSqlDate(int year, int month, int day, int hour, int minute, int second) {
            // The DateTime constructor throws ArgumentOutOfRangeException for impossible values,
            // such as month 13 or day 31 in a 30-day month.
            return this.FormatSqlDate(new DateTime(year, month, day, hour, minute, second));
        }

        /// <summary>
        /// Encode une date pour l'adapter au moteur de la base de données utilisé
        /// </summary>
        /// <param name="year">Année à encoder</param>
        /// <param name="month">Mois à encoder</param>
        /// <param name="day">Jour à encoder</param>
        /// <returns>Date encodée pour le moteur</returns>
        public string FormatSqlDate(int year, int month, int day) {
            // Time is set to midnight, so the output always ends with "00:00:00".
            return this.FormatSqlDate(new DateTime(year, month, day, 0, 0, 0));
        }

        /// <summary>
        /// Encode une date pour l'adapter au moteur de la base de données utilisé
        /// </summary>
        /// <param name="dt">Date à encoder</param>
        /// <returns>Date encodée pour le moteur</returns>
        public string FormatSqlDate(DateTime dt) {
            string sDateFormat;
            // Only the "mdy" and "dmy" orders are mapped. Any other server setting, such as "ymd",
            // makes every date formatting call throw, and so does a missing option through
            // ServerDefaultDateFormat.
            switch (this.ServerDefaultDateFormat) {
                case "mdy":
                    // Month first, with a 24-hour clock. Day 5 of month 3 at 14:07:09 gives
                    // "03-05-yyyy 14:07:09".
                    sDateFormat = "MM-dd-yyyy HH:mm:ss";
                    break;
                case "dmy":
                    // Day first. The same moment gives "05-03-yyyy 14:07:09".
                    sDateFormat = "dd-MM-yyyy HH:mm:ss";
                    break;
                default:
                    throw new InvalidOperationException("Le format de date par défaut du moteur de base de données ('{0}') n'est pas pris en charge.".ToFormatInvariant(this.ServerDefaultDateFormat));
            }
            // ToString uses the invariant culture, so the output depends only on the server
            // option and not on the client culture.
            return dt.ToString(sDateFormat, CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// This wrapper and those below only narrow the parameter arrays to SqlParameter and
        /// forward the call unchanged to DBWorker.
        /// </summary>
        public object ExecuteScalar(CommandType eCommandType, string sCommandText, int iTimeout, params SqlParameter[] oCommandParameters) {
            return base.ExecuteScalar(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        public object ExecuteScalar(CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters) {
            return base.ExecuteScalar(eCommandType, sCommandText, oCommandParameters);
        }

        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, int iTimeout, params SqlParameter[] oCommandParameters) {
            return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters) {
            return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, oCommandParameters);
        }

        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters) {
            return base.ExecuteNonQuery(eCommandType, sCommandText, oCommandParameters);
        }

        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, int iTimeout, params SqlParameter[] oCommandParameters) {
            return base.ExecuteNonQuery(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params SqlParameter[] oCommandParameters) {
            return base.ExecuteReader(eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
        }

        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params SqlParameter[] oCommandParameters) {
            return base.ExecuteReader(eCommandType, sCommandText, pOnRead, oCommandParameters);
        }

        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, int iTimeOut, params SqlParameter[] oCommandParameters) {
            return base.GetDataSet(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters) {
            return base.GetDataSet(eCommandType, sCommandText, oCommandParameters);
        }

        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, int iTimeOut, params SqlParameter[] oCommandParameters) {
            return base.GetDataTable(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters) {
            return base.GetDataTable(eCommandType, sCommandText, oCommandParameters);
        }

        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, int iTimeOut, params SqlParameter[] oCommandParameters) {
            return base.GetDataRow(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters) {
            return base.GetDataRow(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// These overloads also take a handler, which is passed through to the base call as is.
        /// </summary>
        public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params SqlParameter[] oCommandParameters) {
            return base.ExecuteScalar(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters) {
            return base.ExecuteScalar(handler, eCommandType, sCommandText, oCommandParameters);
        }

        public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params SqlParameter[] oCommandParameters) {
            return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters) {
            return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, oCommandParameters);
        }

        public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters) {
            return base.ExecuteNonQuery(handler, eCommandType, sCommandText, oCommandParameters);
        }

        public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params SqlParameter[] oCommandParameters) {
            return base.ExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params SqlParameter[] oCommandParameters) {
            return base.ExecuteReader(handler, eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
        }

        public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params SqlParameter[] oCommandParameters) {
            return base.ExecuteReader(handler, eCommandType, sCommandText, pOnRead, oCommandParameters);
        }

        public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params SqlParameter[] oCommandParameters) {
            return base.GetDataSet(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters) {
            return base.GetDataSet(handler, eCommandType, sCommandText, oCommandParameters);
        }

        public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params SqlParameter[] oCommandParameters) {
            return base.GetDataTable(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters) {
            return base.GetDataTable(handler, eCommandType, sCommandText, oCommandParameters);
        }

        public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params SqlParameter[] oCommandParameters) {
            return base.GetDataRow(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters) {
            return base.GetDataRow(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Construit une chaîne de connexion standard à partir des éléments transmis
        /// </summary>
        /// <param name="sServeur">Addresse du serveur</param>
        /// <param name="sInstance">Instance du serveur</param>
        /// <param name="sDatabase">Nom de la base de données</param>
        /// <returns>Chaîne de connexion à la base de données SqlServer</returns>
        public static string BuildConnectionString(string sServeur, string sInstance, string sDatabase) {
            // The format written here is the one parsed by Local_ProcessConnectionString:
            // "host\instance" in Server and Trusted_Connection=True. A string built here therefore
            // parses back to the same server, instance and database.
            if (!string.IsNullOrEmpty(sInstance)) {
                return "Server=" + sServeur + "\\" + sInstance + ";Database=" + sDatabase + ";Trusted_Connection=True";
            }
            return "Server=" + sServeur + ";Database=" + sDatabase + ";Trusted_Connection=True";
        }

        /// <summary>
        /// Construit une chaîne de connexion standard à partir des éléments transmis
        /// </summary>
        /// <param name="sServeur">Addresse du serveur</param>
        /// <param name="sInstance">Instance du serveur</param>
        /// <param name="sDatabase">Nom de la base de données</param>
        /// <param name="sUser">Pseudo de l'utilisateur</param>
        /// <param name="sPwd">Mot de passe de l'utilisateur</param>
        /// <returns>Chaîne de connexion à la base de données SqlServer</returns>
        public static string BuildConnectionString(string sServeur, string sInstance, string sDatabase, string sUser, string sPwd) {
            if (!string.IsNullOrEmpty(sInstance)) {
                // Values are inserted as is. A user or password containing ';' or '=' will not be
                // read back correctly by the parser above. Trusted_Connection=False is written
                // last, so the parser knows the mode before SetUser is called.
                return "Server=" + sServeur + "\\" + sInstance + ";Database=" + sDatabase + ";User=" + sUser + ";Pwd=" + sPwd + ";Trusted_Connection=False";
            }
            return "Server=" + sServeur + ";Database=" + sDatabase + ";User=" + sUser + ";Pwd=" + sPwd + ";Trusted_Connection=False";
        }

        /// <summary>
        /// Formate les caractères string à envoyer à SQL
        /// </summary>
        /// <param name="valeur">Paramètre</param>
        /// <returns>Valeur correctement encodée pour SQL</returns>
        public static object FillParameter(string valeur) {
            object paramvalue;
            // A null or empty string becomes DBNull. A string of spaces only is trimmed to an
            // empty string, which is still sent as a value, not as null.
            if (!string.IsNullOrEmpty(valeur)) {
                paramvalue = valeur.Trim();
            } else {
                paramvalue = DBNull.Value;
            }
            return paramvalue;
        }

        /// <summary>
        /// Formate les caractères bool à envoyer à SQL
        /// </summary>
        /// <param name="valeur">Paramètre</param>
        /// <returns>Valeur correctement encodée pour SQL</returns>
        public static object FillParameter(bool valeur) {
            // Unlike the other overloads, false is never turned into DBNull, so a bool column
            // always receives a value.
            object paramvalue;
            paramvalue = valeur;
            return paramvalue;
        }

        /// <summary>
        /// Formate les caractères byte à envoyer à SQL
        /// </summary>
        /// <param name="valeur">Paramètre</param>
        /// <returns>Valeur correctement encodée pour SQL</returns>
        public static object FillParameter(byte valeur) {
            object paramvalue;
            // Zero is treated as "no value" and sent as DBNull, so a real 0 cannot be stored
            // through this overload. The same rule applies to the int, long, float, double and
            // decimal overloads.
            if (valeur != 0) {
                paramvalue = valeur;
            } else {
                paramvalue = DBNull.Value;
            }
            return paramvalue;
        }

        /// <summary>
        /// Formate les caractères int à envoyer à SQL
        /// </summary>
        /// <param name="valeur">Paramètre</param>
        /// <returns>Valeur correctement encodée pour SQL</returns>
        public static object FillParameter(int valeur) {
            object paramvalue;
            if (valeur != 0) {
                paramvalue = valeur;
            } else {
                paramvalue = DBNull.Value;
            }
            return paramvalue;
        }

        /// <summary>
        /// Formate les caractères long à envoyer à SQL
        /// </summary>
        /// <param name="valeur">Paramètre</param>
        /// <returns>Valeur correctement encodée pour SQL</returns>
        public static object FillParameter(long valeur) {
            object paramvalue;
            if (valeur != 0) {
                paramvalue = valeur;
            } else {
                paramvalue = DBNull.Value;
            }
            return paramvalue;
        }

        /// <summary>
        /// Formate les caractères float à envoyer à SQL
        /// </summary>
        /// <param name="valeur">Paramètre</param>
        /// <returns>Valeur correctement encodée pour SQL</returns>
        public static object FillParameter(float valeur) {
            object paramvalue;
            // -0.0 equals 0 and so becomes DBNull, while NaN is not equal to 0 and is passed
            // through as a value. The same holds for the double overload.
            if (valeur != 0) {
                paramvalue = valeur;
            } else {
                paramvalue = DBNull.Value;
            }
            return paramvalue;
        }

        /// <summary>
        /// Formate les caractères double à envoyer à SQL
        /// </summary>
        /// <param name="valeur">Paramètre</param>
        /// <returns>Valeur correctement encodée pour SQL</returns>
        public static object FillParameter(double valeur) {
            object paramvalue;
            if (valeur != 0) {
                paramvalue = valeur;
            } else {
                paramvalue = DBNull.Value;
            }
            return paramvalue;
        }

        /// <summary>
        /// Formate les caractères decimal à envoyer à SQL
        /// </summary>
        /// <param name="valeur">Paramètre</param>
        /// <returns>Valeur correctement encodée pour SQL</returns>
        public static object FillParameter(decimal valeur) {
            object paramvalue;
            if (valeur != new decimal(0)) {
                paramvalue = valeur;
            } else {
                paramvalue = DBNull.Value;
            }
            return paramvalue;
        }

        /// <summary>
        /// Formate les caractères datetime à envoyer à SQL
        /// </summary>
        /// <param name="valeur">Paramètre</param>
        /// <returns>Valeur correctement encodée pour SQL</returns>
        public static object FillParameter(DateTime valeur) {
            object paramvalue;
            // DateTime.MinValue is the "no date" sentinel and becomes DBNull. Any other date, even
            // one outside the range of SQL datetime, is passed through unchanged.
            if (valeur != DateTime.MinValue) {
                paramvalue = valeur;
            } else {
                paramvalue = DBNull.Value;
            }
            return paramvalue;
        }
    }
}
