using System;
using System.Collections.Specialized;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Globalization;
using GallaTor.Data.Common;
using GallaTor.Extensions;

namespace GallaTor.Data.SqlServerAzure
{
    /// <summary>
    /// Classe chargée d'interagir avec les SGBD SQL Server et SQL Azure.
    /// </summary>
    public abstract class SqlServerAzureWorker : DBWorker
    {
        /// <summary>
        /// Instancie la classe.
        /// </summary>
        /// <param name="sChaineConnexion">Chaîne de connexion</param>
        /// <param name="sDatabaseName">Nom de la base de données.</param>
        /// <param name="schema">Nom du schéma où est installé l'application.</param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="sChaineConnexion"/> 
        /// <para>- ou -</para> 
        /// <paramref name="sDatabaseName"/> 
        /// </exception>
        protected SqlServerAzureWorker(string sChaineConnexion, string sDatabaseName, string schema)
            : base(DatabaseTypeEnum.SqlServerAzure, sChaineConnexion, 60, sDatabaseName, schema)
        {
            if (string.IsNullOrEmpty(sChaineConnexion))
            {
                throw new ArgumentNullException(nameof(sChaineConnexion));
            }

            // The constructor calls the private parser directly instead of the overridable
            // ProcessConnectionString, so a further override in a subclass does not run while this
            // object is still being built.
            Local_ProcessConnectionString(sChaineConnexion);
        }

        private void Local_ProcessConnectionString(string sChaineConnexion)
        {
            // The base class parses the string first. The fields below are then filled from the
            // same string, and this class reads them from its own properties.
            base.ProcessConnectionString(sChaineConnexion);

            // A trailing ";" produces an empty last segment. It matches no key and is skipped, so
            // "Server=a;Database=b;" parses the same as "Server=a;Database=b".
            string[] aConnexion = sChaineConnexion.Split(";".ToCharArray());
            string sUser = "";

            // On décompose la chaîne de connexion pour pouvoir déterminer si l'on en
            // est en mode d'authentification par Windows NT ou bien par authentification SQL Server
            for (int i = 0, loopTo = aConnexion.Length - 1; i <= loopTo; i++)
            {
                // Each segment is split on its first "=" and only aData[1] is read, so a value may
                // itself hold "=". A recognised key written without "=" (for example a bare
                // "Database") therefore throws IndexOutOfRangeException, while an unknown bare
                // word is ignored.
                string[] aData = aConnexion[i].Split("=".ToCharArray(), 2);
                // Keys are matched exactly as written: case-sensitive and untrimmed. "server=x" or
                // " Server=x" falls through and leaves the property unset. Unknown keys are
                // ignored, and when a key appears twice the last occurrence wins.
                switch (aData[0])
                {
                    case "Server":
                        {
                            // The data source is split on the backslash. "srv\inst" gives Serveur
                            // "srv" and instance "inst", and "srv" alone gives an empty instance.
                            string[] aDatasource = aData[1].Split("\\".ToCharArray());
                            Serveur = aDatasource[0];
                            // Only exactly two parts yield an instance name. With no backslash, or
                            // with more than one, InstanceSqlServer is empty rather than null.
                            InstanceSqlServer = aDatasource.Length == 2 ? aDatasource[1] : string.Empty;
                            break;
                        }

                    case "Database":
                        {
                            Database = aData[1];
                            break;
                        }

                    case "Trusted_Connection":
                        {
                            // Only the words the SQL client takes are accepted, in any case.
                            // Any other value falls to the default branch and aborts parsing
                            // with an exception.
                            switch (aData[1].ToUpperInvariant())
                            {
                                case "TRUE":
                                case "YES":
                                case "SSPI":
                                    {
                                        TrustedConnection = true;
                                        break;
                                    }

                                case "FALSE":
                                case "NO":
                                    {
                                        TrustedConnection = false;
                                        break;
                                    }

                                default:
                                    {
                                        // The offending value is placed in the localized message
                                        // with invariant formatting. Fields already set by earlier
                                        // segments keep their values, and SetUser is not reached.
                                        throw new InvalidOperationException(CB_Data_SqlServerAzure.SqlServerAzureWorker_Local_ProcessConnectionString_InvalidOperationException.ToFormatInvariant(aData[1]));
                                    }
                            }

                            break;
                        }

                    case "User":
                        {
                            // The user is only remembered here and is applied after the loop. That
                            // way SetUser sees the final TrustedConnection whatever the key order:
                            // BuildConnectionString puts Trusted_Connection after User.
                            sUser = aData[1];
                            break;
                        }

                    case "Pwd":
                        {
                            // The password is passed on as soon as it is read, unlike the user,
                            // which is deferred.
                            SetPassword(aData[1]);
                            break;
                        }

                    case "AttachDbFilename":
                        {
                            // The property stays null when the key is absent, which its
                            // documentation treats as the default data directory.
                            AttachDatabaseFileName = aData[1];
                            break;
                        }
                }
            }

            // With no "User" key, an empty string is passed. TrustedConnection is false unless the
            // string set it to True/Yes.
            SetUser(sUser, TrustedConnection);
        }

        protected override void ProcessConnectionString(string sChaineConnexion)
        {
            // Same guard as the constructor. A null or empty string is rejected before any
            // parsing, so the parsed properties keep their previous values.
            if (string.IsNullOrEmpty(sChaineConnexion))
            {
                throw new ArgumentNullException(nameof(sChaineConnexion));
            }

            // Re-parsing overwrites Serveur, Database and the credentials. Properties whose keys
            // are missing from the new string keep their old values; they are not cleared.
            Local_ProcessConnectionString(sChaineConnexion);
        }

        /// <summary>
        /// Méthode chargée d'instancier une connexion à la base de données.
        /// </summary>
        /// <param name="e">Arguments de l'évènement.</param>
        /// <exception cref="ArgumentNullException"><paramref name="e"/> est nul.</exception>
        protected sealed override void OnDBConnectionNeeded(DBConnectionInitializationEventArgs e)
        {
            // The argument check runs before any connection is created, so a null event never
            // leaves a half-built connection.
            if (e is null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            // The connection is built from the string carried by the event arguments, not from the
            // properties parsed above.
            e.Connection = new SqlConnection(e.ConnectionString);
        }

        /// <summary>
        /// Méthode chargée d'instancier un adaptateur vers la base de données.
        /// </summary>
        /// <param name="e">Arguments de l'évènement.</param>
        /// <exception cref="ArgumentNullException"><paramref name="e"/> est nul.</exception>
        protected sealed override void OnDBDataAdapterNeeded(DBDataAdapterInitializationEventArgs e)
        {
            if (e is null)
            {
                // Same null rule as for connections.
                throw new ArgumentNullException(nameof(e));
            }

            // The adapter is created with no commands attached.
            e.DataAdapter = new SqlDataAdapter();
        }

        protected override DBVersion FindDatabaseVersion()
        {
            // The property name goes in as a parameter, not concatenated into the SQL. A null name
            // is sent as an empty string, which matches no row that PopulateDatabase writes unless
            // the name itself is empty.
            object oValeur = ExecuteScalar(CommandType.Text, "SELECT value FROM dbo.DB_PROPERTIES WHERE (PropName=@PropName);", new SqlParameter("@PropName", DatabaseVersionPropertyName ?? string.Empty));

            // No matching row gives null, and then the default DBVersion is returned instead of an
            // exception. A stored value "3" becomes new DBVersion(3) through its text form.
            return oValeur == null ? default : new DBVersion(oValeur.ToString().ToInt());
        }

        protected override DateTime FindDatabaseUpdateDate()
        {
            // Same lookup as the version, keyed on the update-date property name.
            object oValeur = ExecuteScalar(CommandType.Text, "SELECT value FROM dbo.DB_PROPERTIES WHERE (PropName=@PropName);", new SqlParameter("@PropName", DatabaseUpdateDatePropertyName ?? string.Empty));

            // The stored text is parsed with the current culture of the running thread. A missing
            // row yields default(DateTime), that is DateTime.MinValue.
            return oValeur == null ? default : oValeur.ToString().ToDateTime(CultureInfo.CurrentCulture);
        }

        /// <summary>
        /// Récupère le nom du serveur SQL Server.
        /// </summary>
        /// <value>Le nom du serveur SQL Server.</value>
        public string Serveur { get; private set; }

        /// <summary>
        /// Récupère le nom de l'instance SQL Server.
        /// </summary>
        /// <value>Le nom de l'instance SQL Server.</value>
        public string InstanceSqlServer { get; private set; }

        /// <summary>
        /// Récupère le nom de la base de données en cours d'utilisation.
        /// </summary>
        /// <value>le nom de la base de données en cours d'utilisation.</value>
        public string Database { get; private set; }

        /// <summary>
        /// Récupère le nom de domaine de l'utilisateur pour une connexion SQL Server de type NT.
        /// </summary>
        /// <value>
        /// le nom de domaine de l'utilisateur pour une connexion NT,
        /// <c>string.Empty</c> pour une connexion SQL Server.
        /// </value>
        public string UserDomaine
        {
            get
            {
                // The domain is read from the local process environment, so it is the domain of
                // the Windows account running this code. For SQL authentication it is always
                // empty.
                return TrustedConnection ? Environment.UserDomainName : string.Empty;
            }
        }

        /// <summary>
        /// Indique le type de connexion (NT ou SQL Server).
        /// </summary>
        /// <value>
        /// <c>True</c> pour une connexion sous NT,
        /// <c>False</c> pour une connexion SQL Server.
        /// </value>
        public bool TrustedConnection { get; private set; }

        /// <summary>
        /// Récupère le chemin du fichier de données si le fichier dispose d'un chemin spécifique pour sa source.
        /// </summary>
        /// <value>
        /// Le chemin du fichier MDF.
        /// Retourne <c>null</c> si le fichier de données est supposé être dans le répertoire SQL Server par défaut.
        /// </value>
        public string AttachDatabaseFileName { get; private set; }

        /// <summary>
        /// Exécute la requête spécifiée et retourne la première colonne de la première ligne du jeu de résultats renvoyés par la
        /// requête. Toutes les colonnes ou toutes les lignes supplémentaires sont ignorées. Pour les transactions, voir <see cref="T:System.Data.SqlClient.SqlTransaction"/>.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">
        /// La requête ou procédure stockée à exécuter.
        /// </param>
        /// <param name="iTimeout">
        /// Si la requête dépasse ce temps, une exception est levée. La valeur par défaut est 30 secondes.
        /// </param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>
        /// La colonne initiale de la ligne initiale du jeu de résultats renvoyé par la requête.
        /// Les valeurs <c>null</c> de la base de données sont converties en tant que <c>null</c> dans la liste.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public object ExecuteScalar(CommandType eCommandType, string sCommandText, int iTimeout, params SqlParameter[] oCommandParameters)
        {
            // This overload and the ones below only narrow the parameter type to SqlParameter and
            // forward to DBWorker. Timeout, handler and parameter-clearing behaviour are entirely
            // the base class's.
            return base.ExecuteScalar(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Exécute la requête spécifiée et retourne la première colonne de la première ligne du jeu de résultats renvoyés par la
        /// requête. Toutes les colonnes ou toutes les lignes supplémentaires sont ignorées. Pour les transactions, voir <see cref="T:System.Data.SqlClient.SqlTransaction"/>. La valeur de timeout par défaut est de 30 secondes.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">
        /// La requête ou procédure stockée à exécuter.
        /// </param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>
        /// La colonne initiale de la ligne initiale du jeu de résultats renvoyé par la requête.
        /// Les valeurs <c>null</c> de la base de données sont converties en tant que <c>null</c> dans la liste.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public object ExecuteScalar(CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters)
        {
            // Without iTimeout, the base overload chooses the timeout. This type passes 60 to the
            // base constructor, and the "30 seconds" text in the documentation is not enforced
            // here.
            return base.ExecuteScalar(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Exécute une requête spécifiée, ne retourne pas de résultat, ignore les résultats de la requête et <b>ne déclenche pas de transaction</b>.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="iTimeout">
        /// Si la requête dépasse ce temps, une exception est levée. La valeur par défaut est 30 secondes.
        /// Si la valeur spécifiée est 0, alors la commande essaie une exécution infinie.<br/>
        /// Si une exception est levée, les paramètres sont toujours retournés.
        /// </param>
        /// <param name="oCommandParameters">
        /// Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <par><b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</par>
        /// </param>
        /// <returns>
        /// Un objet de type <see cref="T:GallaTor.Data.Common.QueryResult"/> qui représente le résultat de l'exécution.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, int iTimeout, params SqlParameter[] oCommandParameters)
        {
            // Forwarded as-is. Per the documentation, a zero timeout means no limit.
            return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Exécute une requête spécifiée, ne retourne pas de résultat, ignore les résultats de la requête et <b>ne déclenche pas de transaction</b>.<br/>
        /// Le timeout de la commande à la valeur par défaut qui est prise.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.
        /// </param>
        /// <returns>
        /// Un objet de type <see cref="T:GallaTor.Data.Common.QueryResult"/> qui représente le résultat de l'exécution.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Similaire à la méthode ExecuteNonQueryTransactional, mais cette fois-ci la valeur de timeout par défaut est utilisée.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.
        /// </param>
        /// <returns>
        /// Un objet de type <see cref="T:GallaTor.Data.Common.QueryResult"/> qui représente le résultat de l'exécution.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters)
        {
            // Forwarded. The transactional behaviour, as opposed to the NotTransactionnal
            // variants, is decided in the base class.
            return base.ExecuteNonQuery(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Similaire à la méthode ExecuteNonQueryTransactional, avec le timeout spécifié.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="iTimeout">
        /// Si la requête dépasse ce temps, une exception est levée. La valeur par défaut est 30 secondes.<br/>
        /// Si la valeur spécifiée est 0, alors la commande essaie une exécution infinie.<br/>
        /// Si une exception est levée, les paramètres sont toujours retournés.
        /// </param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.
        /// </param>
        /// <returns>
        /// Un objet de type <see cref="T:GallaTor.Data.Common.QueryResult"/> qui représente le résultat de l'exécution.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, int iTimeout, params SqlParameter[] oCommandParameters)
        {
            return base.ExecuteNonQuery(eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Exécute une requête spécifiée, ne retourne pas de résultat, ignore les résultats de la requête et <b>ne déclenche pas de transaction</b>.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="iTimeout">
        /// Si la requête dépasse ce temps, une exception est levée. La valeur par défaut est 30 secondes.
        /// Si la valeur spécifiée est 0, alors la commande essaie une exécution infinie.<br/>
        /// Si une exception est levée, les paramètres sont toujours retournés.
        /// </param>
        /// <param name="pOnRead">
        /// Une méthode déclarée par l'appelant et qui reçoit le résultat de l'exécution de la demande en cours.
        /// </param>
        /// <param name="oCommandParameters">
        /// Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <par><b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</par>
        /// </param>
        /// <returns>
        /// Un objet de type <see cref="T:GallaTor.Data.Common.QueryResult"/> qui représente le résultat de l'exécution.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params SqlParameter[] oCommandParameters)
        {
            // The predicate is handed to the base class unchanged. What a false return does to the
            // read loop is defined there.
            return base.ExecuteReader(eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
        }

        /// <summary>
        /// Exécute une requête spécifiée, ne retourne pas de résultat, ignore les résultats de la requête et <b>ne déclenche pas de transaction</b>.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="pOnRead">
        /// Une méthode déclarée par l'appelant et qui reçoit le résultat de l'exécution de la demande en cours.
        /// </param>
        /// <param name="oCommandParameters">
        /// Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <par><b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</par>
        /// </param>
        /// <returns>
        /// Un objet de type <see cref="T:GallaTor.Data.Common.QueryResult"/> qui représente le résultat de l'exécution.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params SqlParameter[] oCommandParameters)
        {
            return base.ExecuteReader(eCommandType, sCommandText, pOnRead, oCommandParameters);
        }

        /// <summary>
        /// Retourne un jeu de données.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>
        /// Une instance DataSet remplie.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, int iTimeOut, params SqlParameter[] oCommandParameters)
        {
            // Parameters passed here become attached to the command, and the documentation says
            // their collection is emptied after execution. The same SqlParameter instances cannot
            // be reused in a second call without that in mind.
            return base.GetDataSet(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Retourne un jeu de données.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>
        /// Une instance DataSet remplie.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public DataSet GetDataSet(CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters)
        {
            return base.GetDataSet(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Retourne une table de données.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="iTimeOut">
        /// Si la requête dépasse ce temps, une exception est levée. La valeur par défaut est 30 secondes.
        /// Si la valeur spécifiée est 0, alors la commande essaie une exécution infinie.<br/>
        /// Si une exception est levée, les paramètres sont toujours retournés.
        /// </param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>Une instance DataSet remplie.</returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, int iTimeOut, params SqlParameter[] oCommandParameters)
        {
            // Returns a DataTable even though the returns tag speaks of a DataSet.
            return base.GetDataTable(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Retourne une table de données.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>Une instance DataSet remplie.</returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public DataTable GetDataTable(CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters)
        {
            return base.GetDataTable(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Retourne un DataRow ou null s'il n'existe aucune correspondance.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="iTimeOut">
        /// Si la requête dépasse ce temps, une exception est levée. La valeur par défaut est 30 secondes.
        /// Si la valeur spécifiée est 0, alors la commande essaie une exécution infinie.<br/>
        /// Si une exception est levée, les paramètres sont toujours retournés.
        /// </param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>
        /// DataRow ou null.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, int iTimeOut, params SqlParameter[] oCommandParameters)
        {
            // Per the documentation, null is returned when no row matches, so callers must test
            // for null before indexing.
            return base.GetDataRow(eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Retourne un DataRow ou null s'il n'existe aucune correspondance.
        /// </summary>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>
        /// DataRow ou null.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public DataRow GetDataRow(CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters)
        {
            return base.GetDataRow(eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Exécute la requête spécifiée et retourne la première colonne de la première ligne du jeu de résultats renvoyés par la
        /// requête. Toutes les colonnes ou toutes les lignes supplémentaires sont ignorées. Pour les transactions, voir <see cref="T:System.Data.SqlClient.SqlTransaction"/>.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">
        /// La requête ou procédure stockée à exécuter.
        /// </param>
        /// <param name="iTimeout">
        /// Si la requête dépasse ce temps, une exception est levée. La valeur par défaut est 30 secondes.
        /// </param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>
        /// La colonne initiale de la ligne initiale du jeu de résultats renvoyé par la requête.
        /// Les valeurs <c>null</c> de la base de données sont converties en tant que <c>null</c> dans la liste.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params SqlParameter[] oCommandParameters)
        {
            // The handler is forwarded with the other arguments. A null handler is accepted
            // elsewhere in this class, for example in GetTableNames.
            return base.ExecuteScalar(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Exécute la requête spécifiée et retourne la première colonne de la première ligne du jeu de résultats renvoyés par la
        /// requête. Toutes les colonnes ou toutes les lignes supplémentaires sont ignorées. Pour les transactions, voir <see cref="T:System.Data.SqlClient.SqlTransaction"/>. La valeur de timeout par défaut est de 30 secondes.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">
        /// La requête ou procédure stockée à exécuter.
        /// </param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>
        /// La colonne initiale de la ligne initiale du jeu de résultats renvoyé par la requête.
        /// Les valeurs <c>null</c> de la base de données sont converties en tant que <c>null</c> dans la liste.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters)
        {
            // Handler variant with the base default timeout.
            return base.ExecuteScalar(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Exécute une requête spécifiée, ne retourne pas de résultat, ignore les résultats de la requête et <b>ne déclenche pas de transaction</b>.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="iTimeout">
        /// Si la requête dépasse ce temps, une exception est levée. La valeur par défaut est 30 secondes.<br/>
        /// Si la valeur spécifiée est 0, alors la commande essaie une exécution infinie.<br/>
        /// Si une exception est levée, les paramètres sont toujours retournés.
        /// </param>
        /// <param name="oCommandParameters">
        /// Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <par><b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</par>
        /// </param>
        /// <returns>
        /// Un objet de type <see cref="T:GallaTor.Data.Common.QueryResult"/> qui représente le résultat de l'exécution.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params SqlParameter[] oCommandParameters)
        {
            // Handler variant of the non-transactional call with an explicit timeout.
            return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Exécute une requête spécifiée, ne retourne pas de résultat, ignore les résultats de la requête et <b>ne déclenche pas de transaction</b>.<br/>
        /// Le timeout de la commande à la valeur par défaut qui est prise.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.
        /// </param>
        /// <returns>
        /// Un objet de type <see cref="T:GallaTor.Data.Common.QueryResult"/> qui représente le résultat de l'exécution.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters)
        {
            // Handler variant of the non-transactional call with the base default timeout.
            return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Similaire à la méthode ExecuteNonQueryTransactional, mais cette fois-ci la valeur de timeout par défaut est utilisée.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.
        /// </param>
        /// <returns>
        /// Un objet de type <see cref="T:GallaTor.Data.Common.QueryResult"/> qui représente le résultat de l'exécution.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters)
        {
            // Handler variant of ExecuteNonQuery with the base default timeout.
            return base.ExecuteNonQuery(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Similaire à la méthode ExecuteNonQueryTransactional, avec le timeout spécifié.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="iTimeout">
        /// Si la requête dépasse ce temps, une exception est levée. La valeur par défaut est 30 secondes.<br/>
        /// Si la valeur spécifiée est 0, alors la commande essaie une exécution infinie.<br/>
        /// Si une exception est levée, les paramètres sont toujours retournés.
        /// </param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.
        /// </param>
        /// <returns>
        /// Un objet de type <see cref="T:GallaTor.Data.Common.QueryResult"/> qui représente le résultat de l'exécution.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params SqlParameter[] oCommandParameters)
        {
            // Handler variant of ExecuteNonQuery with an explicit timeout.
            return base.ExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
        }

        /// <summary>
        /// Exécute une requête spécifiée, ne retourne pas de résultat, ignore les résultats de la requête et <b>ne déclenche pas de transaction</b>.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="iTimeout">
        /// Si la requête dépasse ce temps, une exception est levée. La valeur par défaut est 30 secondes.
        /// Si la valeur spécifiée est 0, alors la commande essaie une exécution infinie.<br/>
        /// Si une exception est levée, les paramètres sont toujours retournés.
        /// </param>
        /// <param name="pOnRead">
        /// Une méthode déclarée par l'appelant et qui reçoit le résultat de l'exécution de la demande en cours.
        /// </param>
        /// <param name="oCommandParameters">
        /// Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <par><b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</par>
        /// </param>
        /// <returns>
        /// Un objet de type <see cref="T:GallaTor.Data.Common.QueryResult"/> qui représente le résultat de l'exécution.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params SqlParameter[] oCommandParameters)
        {
            // Handler variant of ExecuteReader. The predicate and the handler are both forwarded
            // unchanged.
            return base.ExecuteReader(handler, eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
        }

        /// <summary>
        /// Exécute une requête spécifiée, ne retourne pas de résultat, ignore les résultats de la requête et <b>ne déclenche pas de transaction</b>.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="pOnRead">
        /// Une méthode déclarée par l'appelant et qui reçoit le résultat de l'exécution de la demande en cours.
        /// </param>
        /// <param name="oCommandParameters">
        /// Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <par><b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</par>
        /// </param>
        /// <returns>
        /// Un objet de type <see cref="T:GallaTor.Data.Common.QueryResult"/> qui représente le résultat de l'exécution.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params SqlParameter[] oCommandParameters)
        {
            // Handler variant of ExecuteReader with the base default timeout.
            return base.ExecuteReader(handler, eCommandType, sCommandText, pOnRead, oCommandParameters);
        }

        /// <summary>
        /// Retourne un jeu de données.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>
        /// Une instance DataSet remplie.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params SqlParameter[] oCommandParameters)
        {
            // Handler variant of GetDataSet with an explicit timeout.
            return base.GetDataSet(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Retourne un jeu de données.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>
        /// Une instance DataSet remplie.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters)
        {
            // Handler variant of GetDataSet with the base default timeout.
            return base.GetDataSet(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Retourne une table de données.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="iTimeOut">
        /// Si la requête dépasse ce temps, une exception est levée. La valeur par défaut est 30 secondes.
        /// Si la valeur spécifiée est 0, alors la commande essaie une exécution infinie.<br/>
        /// Si une exception est levée, les paramètres sont toujours retournés.
        /// </param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>Une instance DataSet remplie.</returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params SqlParameter[] oCommandParameters)
        {
            // Handler variant of GetDataTable with an explicit timeout.
            return base.GetDataTable(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Retourne une table de données.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>Une instance DataSet remplie.</returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters)
        {
            // Handler variant of GetDataTable with the base default timeout. GetTableNames calls
            // this one with a null handler.
            return base.GetDataTable(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Retourne un DataRow ou null s'il n'existe aucune correspondance.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="iTimeOut">
        /// Si la requête dépasse ce temps, une exception est levée. La valeur par défaut est 30 secondes.
        /// Si la valeur spécifiée est 0, alors la commande essaie une exécution infinie.<br/>
        /// Si une exception est levée, les paramètres sont toujours retournés.
        /// </param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>
        /// DataRow ou null.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params SqlParameter[] oCommandParameters)
        {
            // Handler variant of GetDataRow. A missing row gives null.
            return base.GetDataRow(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
        }

        /// <summary>
        /// Retourne un DataRow ou null s'il n'existe aucune correspondance.
        /// </summary>
        /// <param name="handler">
        /// Un gestionnnaire d'évènement appelé au cours de l'exécution de la requête.
        /// </param>
        /// <param name="eCommandType">
        /// <para>CommandType.StoredProcedure Le nom de la procédure stockée.</para>
        /// <para>CommandType.TableDirect Le nom de la table dont vous souhaitez retourner toutes les lignes et colonnes.</para>
        /// <para>CommandType.Text Requête SQL textuelle.</para>
        /// </param>
        /// <param name="sCommandText">La requête ou procédure stockée à lancer.</param>
        /// <param name="oCommandParameters">Paramètres exigés par la requête ou la procédure stockée à exécuter.
        /// <b>Attention</b> Les paramètres sont associés avec la commande, et la collection dans laquelle ils se trouvent
        /// est vidée après l'exécution.</param>
        /// <returns>
        /// DataRow ou null.
        /// </returns>
        /// <exception cref="InvalidOperationException">Impossible d'exécuter la commande.</exception>
        public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params SqlParameter[] oCommandParameters)
        {
            // Handler variant of GetDataRow with the base default timeout.
            return base.GetDataRow(handler, eCommandType, sCommandText, oCommandParameters);
        }

        /// <summary>
        /// Lance les requêtes de création des tables nécessaires pour l'utilisation de l'application.
        /// </summary>
        public void PopulateDatabase()
        {
            // Création des tables
            string sSQL;


            // Table de paramétrage et d'identification de la base de données
            sSQL = "CREATE TABLE [dbo].[DB_PROPERTIES] ([PropName] VARCHAR (50)  NOT NULL, [Value] VARCHAR (100) NOT NULL, PRIMARY KEY CLUSTERED ([PropName] ASC));";

            // The table must exist before the two inserts below. The statement has no existence
            // test, so a second call on the same database fails here, because CREATE TABLE finds
            // the table already present and no default row is written again.
            _ = ExecuteNonQuery(CommandType.Text, sSQL);

            // Insertion des données par défaut
            sSQL = "INSERT dbo.DB_PROPERTIES (PropName, Value) VALUES (@PropName, @Value)";
            // The version starts at "0". FindDatabaseVersion reads it back as new DBVersion(0).
            // Value is VARCHAR(100), so every property is stored as text.
            _ = ExecuteNonQuery(CommandType.Text, sSQL, new SqlParameter("@PropName", DatabaseVersionPropertyName ?? string.Empty), new SqlParameter("@Value", "0"));

            // The date is written with the current culture, as the updater writes it and as
            // FindDatabaseUpdateDate parses it back. The PropName primary key means each of the
            // two names can be inserted only once.
            _ = ExecuteNonQuery(CommandType.Text, sSQL, new SqlParameter("@PropName", DatabaseUpdateDatePropertyName ?? string.Empty), new SqlParameter("@Value", DateTime.Now.ToString(CultureInfo.CurrentCulture)));
        }

        /// <summary>
        /// Récupère la liste des tables de la base.
        /// </summary>
        /// <returns>La liste des tables existantes dans la base.</returns>
        public StringCollection GetTableNames()
        {
            // The null handler selects the handler overload with the base default timeout.
            DataTable tTable = GetDataTable(null, CommandType.Text, "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA=@Schema;", new SqlParameter("@Schema", Schema ?? string.Empty));

            var oRetour = new StringCollection();
            // An empty result yields an empty collection, never null.
            foreach (DataRow oRow in tTable.Rows)
            {
                // Names are copied in the order returned by the server. No sort is applied.
                _ = oRetour.Add(oRow["TABLE_NAME"].ToString());
            }

            return oRetour;
        }

        #region "Méthodes statiques pour aider à la connexion SQL Server & Azure"

        /// <summary>
        /// Retourne une chaîne de connexion complète.
        /// </summary>
        /// <param name="sServeur">Adresse du serveur SQL Server.</param>
        /// <param name="sInstance">Nom de l'instance SQL Server.</param>
        /// <param name="sDatabase">Nom de la base de données SQL Server à utiliser.</param>
        /// <returns>Chaîne de connexion.</returns>
        public static string BuildConnectionString(string sServeur, string sInstance, string sDatabase)
        {
            // For ("srv", "inst", "db") this gives
            // "Server=srv\inst;Database=db;Trusted_Connection=True". With a null or empty
            // instance, the backslash is omitted. The output uses exactly the keys that
            // Local_ProcessConnectionString recognises, so it parses back into the same Serveur,
            // InstanceSqlServer and Database.
            string sRetour = "Server="
                             + sServeur
                             + (string.IsNullOrEmpty(sInstance) ? "" : "\\" + sInstance)
                             + ";Database=" + sDatabase
                             + ";Trusted_Connection=True";
            return sRetour;
        }

        /// <summary>
        /// Retourne une chaîne de connexion complète.
        /// </summary>
        /// <param name="sServeur">Adresse du serveur SQL Server.</param>
        /// <param name="sInstance">Nom de l'instance SQL Server.</param>
        /// <param name="sDatabase">Nom de la base de données SQL Server à utiliser.</param>
        /// <param name="sUser">Nom d'utilisateur de la base de données SQL Server.</param>
        /// <param name="sPwd">Mot de passe de l'utilisateur de la base de données SQL Server.</param>
        /// <returns>Chaîne de connexion.</returns>
        public static string BuildConnectionString(string sServeur, string sInstance, string sDatabase, string sUser, string sPwd)
        {
            // For ("srv", "", "db", "u", "p") this gives
            // "Server=srv;Database=db;User=u;Pwd=p;Trusted_Connection=False". Values are inserted
            // verbatim, with no quoting or escaping.
            string sRetour = "Server="
                             + sServeur
                             + (string.IsNullOrEmpty(sInstance) ? "" : "\\" + sInstance)
                             + ";Database=" + sDatabase
                             + ";User=" + sUser
                             + ";Pwd=" + sPwd
                             + ";Trusted_Connection=False";
            return sRetour;
        }

        /// <summary>
        /// Retourne un objet de type <see cref="System.DBNull"/> si la chaîne de caractère reçue est <c>null</c> ou vide. 
        /// Sinon, une copie de la chaîne avec les espaces de début et de fin supprimés est retournée.
        /// </summary>
        /// <param name="valeur">
        /// Chaîne de caractère à vérifier.
        /// </param>
        /// <returns>
        /// <c>DBNull.Value</c> si la chaîne de caractère reçue est <c>null</c> ou vide, 
        /// sinon, une copie de la chaîne avec les espaces de début et de fin supprimés.
        /// </returns>
        public static object FillParameter(string valeur)
        {
            // Only null and "" become DBNull. A whitespace-only string such as "  " is not empty,
            // so it is trimmed to "" and sent as an empty string rather than as NULL.
            return string.IsNullOrEmpty(valeur) ? (object)DBNull.Value : valeur.Trim();
        }

        /// <overloads>
        /// Retourne <c>DBNull.Value</c> si la valeur reçue est égale à la valeur par défaut du type.
        /// </overloads>
        /// <summary>
        /// Retourne `value` tel quel.
        /// </summary>
        /// <param name="valeur">Valeur à vérifier.</param>
        /// <returns>La valeur reçue.</returns>
        public static object FillParameter(bool valeur) => valeur;

        /// <summary>
        /// Si `value` est égal à sa valeur par défaut, retourne `DBNull.Value`. Sinon, retourne `value`.
        /// </summary>
        /// <param name="valeur">Valeur à vérifier.</param>
        /// <returns><c>DBNull.Value</c> si <c>value</c> est égal a sa valeur par défaut (<c>default</c> in Visual Basic). Sinon retourne <c>value</c>.</returns>
        public static object FillParameter(byte valeur) => valeur == 0 ? (object)DBNull.Value : valeur;

        /// <summary>
        /// Si `value` est égal à sa valeur par défaut, retourne `DBNull.Value`. Sinon, retourne `value`.
        /// </summary>
        /// <param name="valeur">Valeur à vérifier.</param>
        /// <returns><c>DBNull.Value</c> si <c>value</c> est égal a sa valeur par défaut (<c>default</c> in Visual Basic). Sinon retourne <c>value</c>.</returns>
        public static object FillParameter(int valeur) => valeur == 0 ? (object)DBNull.Value : valeur;

        /// <summary>
        /// Si `value` est égal à sa valeur par défaut, retourne `DBNull.Value`. Sinon, retourne `value`.
        /// </summary>
        /// <param name="valeur">Valeur à vérifier.</param>
        /// <returns><c>DBNull.Value</c> si <c>value</c> est égal a sa valeur par défaut (<c>default</c> in Visual Basic). Sinon retourne <c>value</c>.</returns>
        public static object FillParameter(long valeur) => valeur == 0L ? (object)DBNull.Value : valeur;

        /// <summary>
        /// Si `value` est égal à sa valeur par défaut, retourne `DBNull.Value`. Sinon, retourne `value`.
        /// </summary>
        /// <param name="valeur">Valeur à vérifier.</param>
        /// <returns><c>DBNull.Value</c> si <c>value</c> est égal a sa valeur par défaut (<c>default</c> in Visual Basic). Sinon retourne <c>value</c>.</returns>
        public static object FillParameter(float valeur) => valeur == 0f ? (object)DBNull.Value : valeur;

        /// <summary>
        /// Si `value` est égal à sa valeur par défaut, retourne `DBNull.Value`. Sinon, retourne `value`.
        /// </summary>
        /// <param name="valeur">Valeur à vérifier.</param>
        /// <returns><c>DBNull.Value</c> si <c>value</c> est égal a sa valeur par défaut (<c>default</c> in Visual Basic). Sinon retourne <c>value</c>.</returns>
        public static object FillParameter(double valeur) => valeur == 0d ? (object)DBNull.Value : valeur;

        /// <summary>
        /// Si `value` est égal à sa valeur par défaut, retourne `DBNull.Value`. Sinon, retourne `value`.
        /// </summary>
        /// <param name="valeur">Valeur à vérifier.</param>
        /// <returns><c>DBNull.Value</c> si <c>value</c> est égal a sa valeur par défaut (<c>default</c> in Visual Basic). Sinon retourne <c>value</c>.</returns>
        public static object FillParameter(decimal valeur) => valeur == 0m ? (object)DBNull.Value : valeur;

        /// <summary>
        /// Si `value` est égal à sa valeur par défaut, retourne `DBNull.Value`. Sinon, retourne `value`.
        /// </summary>
        /// <param name="valeur">Valeur à vérifier.</param>
        /// <returns><c>DBNull.Value</c> si <c>value</c> est égal a sa valeur par défaut (<c>default</c> in Visual Basic). Sinon retourne <c>value</c>.</returns>
        public static object FillParameter(DateTime valeur) => valeur == default ? (object)DBNull.Value : valeur;
        #endregion
    }
}
