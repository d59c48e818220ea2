using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Text;
using static GallaTor.Extensions.StringExtensions;

namespace GallaTor.Data.Common
{
    /// <summary>
    /// Classe abstraite permettant la connexion à une base de données avec le provider OleDB
    /// ( voir : http://www.connectionstrings.com/access )
    /// ( voir aussi : https://learn.microsoft.com/en-us/sql/ado/guide/security/connecting-using-providers?view=sql-server-ver16 )
    /// </summary>
    public abstract class OleDBWorker : DBWorker
    {
        /// <summary>
        /// Constructeur
        /// </summary>
        protected OleDBWorker(string sChaineConnexion, string sDatabaseName, string schema)
            : base(DatabaseTypeEnum.OleDB, sChaineConnexion, 60, sDatabaseName, schema)
        {
            // Runs the parse right after the base constructor, so Provider, DataSource, user,
            // password and ComplementChaineConnexion are already set when construction ends.
            Local_ProcessConnectionString(sChaineConnexion);
        }


        /// <summary>
        /// Traite la chaine de connexion
        /// </summary>
        private void Local_ProcessConnectionString(string sChaineConnexion)
        {
            //
            // On analyse la chaine de connexion
            System.Collections.Generic.Dictionary<string, string> parsed = sChaineConnexion.ParseConnectionString();


            //
            // Récupération des informations importantes :
            // On va extraire les valeurs les plus importantes de la chaine de connexion,
            // et on va les placer dans des zones de données pour un accès plus pratique.

            // Provider
            if (parsed.ContainsKey("Provider"))
            {
                // Keys are looked up with the exact spelling and case shown here. A key written as
                // "provider" stays in the dictionary and ends up in ComplementChaineConnexion.
                Provider = parsed["Provider"];
                // Each recognised key is removed so that only the unrecognised settings are left
                // for ComplementChaineConnexion.
                parsed.Remove("Provider");
            }
            else
            {
                // With no Provider key the value is the empty string, never null.
                Provider = "";
            }

            // User
            if (parsed.ContainsKey("User"))
            {
                // "User" is read first. If "User Id" is also present, the check below runs
                // afterwards and its value wins.
                base.SetUser(parsed["User"]);
                parsed.Remove("User");
            }
            else
            {
                // The user is reset to empty when "User" is absent, so a value from an earlier
                // parse does not carry over. "User Id" can still set it below.
                base.SetUser("");
            }
            // This check runs whatever the branch above did. For "User=a;User Id=b" the user ends
            // up as "b", and both keys are removed.
            if (parsed.ContainsKey("User Id"))
            {
                base.SetUser(parsed["User Id"]);
                parsed.Remove("User Id");
            }

            // Password
            if (parsed.ContainsKey("Pwd"))
            {
                // Same order as for the user: "Pwd" is read first and "Password" overrides it if
                // both are present.
                base.SetPassword(parsed["Pwd"]);
                parsed.Remove("Pwd");
            }
            else
            {
                // The password is reset to empty when "Pwd" is absent. A "Password" key below can
                // still set it.
                base.SetPassword("");
            }
            // This check is separate from the Pwd branch. For "Pwd=x;Password=y" the password ends
            // up as "y".
            if (parsed.ContainsKey("Password"))
            {
                base.SetPassword(parsed["Password"]);
                parsed.Remove("Password");
            }

            // DataSource
            if (parsed.ContainsKey("Data Source"))
            {
                // DataSource is the text after "Data Source=", such as an Access file path. It is
                // an empty string when the key is missing.
                DataSource = parsed["Data Source"];
                parsed.Remove("Data Source");
            }
            else
            {
                DataSource = "";
            }


            //
            // Construction d'une chaine de création de connexion par extraction uniquement du provider DataSource
            StringBuilder csb = new StringBuilder();
            // Every leftover pair is written back as ";key=value", so the result starts with a
            // separator or is empty. For example, leftovers {Persist Security Info=False,
            // Mode=Share Deny None} give ";Persist Security Info=False;Mode=Share Deny None".
            foreach (KeyValuePair<string, string> oKeyValue in parsed)
            {
                // Values are appended exactly as the parser returned them, with no quoting. A
                // value containing ';' or '=' is only kept intact if the parser's output still
                // holds it that way.
                if (!string.IsNullOrEmpty(oKeyValue.Key)) csb.Append(";" + oKeyValue.Key + "=" + oKeyValue.Value);
            }
            // The leading ';' lets this string be appended straight after "Data Source=..." in
            // BuildConnectionString without adding a separator.
            ComplementChaineConnexion = csb.ToString();


        }


        /// <summary>
        /// Traite la chaine de connexion (processing)
        /// </summary>
        protected override void ProcessConnectionString(string sChaineConnexion)
        {
            // Both null and empty strings are rejected here, and both raise ArgumentNullException.
            // The constructor path does not make this check.
            if (string.IsNullOrEmpty(sChaineConnexion))
            {
                throw new ArgumentNullException("sChaineConnexion");
            }

            // Re-parsing resets Provider, DataSource, user and password to empty when their keys
            // are missing, so nothing from the previous string survives.
            Local_ProcessConnectionString(sChaineConnexion);
        }


        /// <summary>
        /// Evènement déclenché qu peut déclencher la création d'une connexion
        /// </summary>
        protected sealed override void OnDBConnectionNeeded(DBWorker.DBConnectionInitializationEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException("e");
            }

            // Every connection the base class asks for is an OleDbConnection built from the string
            // carried by the event args. The method is sealed so subclasses cannot switch
            // provider.
            e.Connection = new OleDbConnection(e.ConnectionString);
        }


        /// <summary>
        /// Evènement déclenché qu peut déclencher la création d'un adaptateur
        /// </summary>
        protected sealed override void OnDBDataAdapterNeeded(DBWorker.DBDataAdapterInitializationEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException("e");
            }

            // The adapter is created without a command. Filling in the select command is left to
            // the caller of this event.
            e.DataAdapter = new OleDbDataAdapter();
        }


        /// <summary>
        /// Retourne la connexion à partir de ce qui est indiqué dans la chaine de connexion
        /// </summary>
        public OleDbConnection Connexion
        {
            // Each read of this property returns a new, unopened connection that the caller owns
            // and must dispose. Two reads never return the same object.
            get { return new OleDbConnection(ChaineConnexion); }
        }


        /// <summary>
        /// Retourne le provider utilisé pour créer la connexion
        /// </summary>
        public string Provider { get; private set; }


        /// <summary>
        /// Retourne les arguments de création de la connexion
        /// </summary>
        public string ComplementChaineConnexion { get; private set; }


        /// <summary>
        /// Retourne le data source, qui correspond au fichier d'enregistrement de la base de données
        /// </summary>
        public string DataSource { get; private set; }






        /// <summary>
        /// Méthode permettant d'exécuter une requête Sql attendant 1 résultat, et de le retourner
        /// </summary>
        public object ExecuteScalar(CommandType eCommandType, string sCommandText, int iTimeout, params OleDbParameter[] oCommandParameters)
        {
            // These typed overloads narrow the parameter type to OleDbParameter and forward
            // everything else to the base class unchanged.
            return base.ExecuteScalar(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant d'exécuter une requête Sql attendant 1 résultat, et de le retourner
        /// </summary>
        public object ExecuteScalar(CommandType eCommandType, string sCommandText, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteScalar(eCommandType, sCommandText, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant d'exécuter une requête Sql sans transaction, avec échappement
        /// </summary>
        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant d'exécuter une requête Sql sans transaction, avec échappement
        /// </summary>
        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, int iTimeout, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant d'exécuter une requête Sql sans transaction, avec échappement
        /// </summary>
        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(eCommandType, sCommandText, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant d'exécuter une requête Sql sans transaction, avec échappement
        /// </summary>
        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, int iTimeout, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }


        /// <summary>
        /// Exécution d'une requête Sql de type lecture, avec retour de la lecture dans un delegate
        /// </summary>
        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, int iTimeout, Predicate<System.Data.Common.DbDataReader> pOnRead, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteReader(eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
        }


        /// <summary>
        /// Exécution d'une requête Sql de type lecture, avec retour de la lecture dans un delegate
        /// </summary>
        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, Predicate<System.Data.Common.DbDataReader> pOnRead, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteReader(eCommandType, sCommandText, pOnRead, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant de récupérer les enregistrements d'un DataSet
        /// </summary>
        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, int iTimeOut, params OleDbParameter[] oCommandParameters)
        {
            return base.GetDataSet(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant de récupérer les enregistrements d'un DataSet
        /// </summary>
        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, params OleDbParameter[] oCommandParameters)
        {
            return base.GetDataSet(eCommandType, sCommandText, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant de récupérer les enregistrements d'une DataTable
        /// </summary>
        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, int iTimeOut, params OleDbParameter[] oCommandParameters)
        {
            return base.GetDataTable(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant de récupérer les enregistrements d'une DataTable
        /// </summary>
        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, params OleDbParameter[] oCommandParameters)
        {
            return base.GetDataTable(eCommandType, sCommandText, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant de récupérer les enregistrements d'une DataRow
        /// </summary>
        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, int iTimeOut, params OleDbParameter[] oCommandParameters)
        {
            return base.GetDataRow(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant de récupérer les enregistrements d'une DataRow
        /// </summary>
        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, params OleDbParameter[] oCommandParameters)
        {
            return base.GetDataRow(eCommandType, sCommandText, oCommandParameters);
        }

        #region DataProcessing evented versions

        /// <summary>
        /// Méthode permettant d'exécuter une requête Sql attendant 1 résultat, et de le retourner
        /// </summary>
        public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params OleDbParameter[] oCommandParameters)
        {
            // These overloads are the same as the ones above but also pass the processing handler
            // through to the base class.
            return base.ExecuteScalar(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant d'exécuter une requête Sql attendant 1 résultat, et de le retourner
        /// </summary>
        public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteScalar(handler, eCommandType, sCommandText, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant d'exécuter une requête Sql sans transaction, avec échappement
        /// </summary>
        public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant d'exécuter une requête Sql sans transaction, avec échappement
        /// </summary>
        public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant d'exécuter une requête Sql sans transaction, avec échappement
        /// </summary>
        public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(handler, eCommandType, sCommandText, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant d'exécuter une requête Sql sans transaction, avec échappement
        /// </summary>
        public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }


        /// <summary>
        /// Exécution d'une requête Sql de type lecture, avec retour de la lecture dans un delegate
        /// </summary>
        public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, Predicate<System.Data.Common.DbDataReader> pOnRead, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteReader(handler, eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
        }


        /// <summary>
        /// Exécution d'une requête Sql de type lecture, avec retour de la lecture dans un delegate
        /// </summary>
        public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, Predicate<System.Data.Common.DbDataReader> pOnRead, params OleDbParameter[] oCommandParameters)
        {
            return base.ExecuteReader(handler, eCommandType, sCommandText, pOnRead, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant de récupérer les enregistrements d'un DataSet
        /// </summary>
        public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params OleDbParameter[] oCommandParameters)
        {
            return base.GetDataSet(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant de récupérer les enregistrements d'un DataSet
        /// </summary>
        public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OleDbParameter[] oCommandParameters)
        {
            return base.GetDataSet(handler, eCommandType, sCommandText, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant de récupérer les enregistrements d'une DataTable
        /// </summary>
        public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params OleDbParameter[] oCommandParameters)
        {
            return base.GetDataTable(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant de récupérer les enregistrements d'une DataTable
        /// </summary>
        public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OleDbParameter[] oCommandParameters)
        {
            return base.GetDataTable(handler, eCommandType, sCommandText, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant de récupérer les enregistrements d'une DataRow
        /// </summary>
        public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params OleDbParameter[] oCommandParameters)
        {
            return base.GetDataRow(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }


        /// <summary>
        /// Méthode permettant de récupérer les enregistrements d'une DataRow
        /// </summary>
        public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OleDbParameter[] oCommandParameters)
        {
            return base.GetDataRow(handler, eCommandType, sCommandText, oCommandParameters);
        }

        #endregion DataProcessing evented versions

        /// <summary>
        /// Méthode statique permettant de créer une chaine de connexion pour OleDb en indiquant les arguments de base
        /// </summary>
        public static string BuildConnectionString(string sProvider, string sDataSource, string sComplementChaineConnexion)
        {
            // voir : http://www.connectionstrings.com/microsoft-access/
            return "Provider=" + sProvider + ";Data Source=" + sDataSource + sComplementChaineConnexion;
        }


        /// <summary>
        /// Méthode statique permettant de créer une chaine de connexion pour OleDb en indiquant les arguments de base
        /// </summary>
        public static string BuildConnectionString(string sProvider, string sDataSource, string sComplementChaineConnexion, string sUser, string sPwd)
        {
            // No separator is added before sComplementChaineConnexion, so it must be empty or
            // start with ';', as ComplementChaineConnexion does. The user and password are
            // inserted unquoted under the keys "User" and "Pwd", which the parser above recognises
            // again.
            return "Provider=" + sProvider + ";Data Source=" + sDataSource + ";User=" + sUser + ";Pwd=" + sPwd + sComplementChaineConnexion;
        }
    }
}
