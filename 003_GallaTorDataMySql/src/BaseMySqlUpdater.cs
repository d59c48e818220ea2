using System;

using GallaTor.Extensions;

namespace GallaTor.Data.MySql
{
    /// <summary>
    /// Classe de base pour les objets de mise à jour de schéma d'une base MySql
    /// </summary>
    public abstract class BaseMySqlUpdater : BaseUpdater
    {
        /// <summary>
        /// The worker is checked after the base constructor has run, so the base never sees it;
        /// without the check a null worker would only fail later, in AddVersionUpdateCommands.
        /// </summary>
        protected BaseMySqlUpdater(MySqlWorker dbWorker, IDatabaseChecker dbChecker, int iOldVersion, int iNewVersion)
            : base(dbChecker, iOldVersion, iNewVersion)
        {
            if (dbWorker == null)
            {
                throw new ArgumentNullException("dbWorker");
            }

            DatabaseWorker = dbWorker;
        }

        protected MySqlWorker DatabaseWorker { get; private set; }

        /// <summary>
        /// Queues the two statements that record the target version and the update time in
        /// sys_DB_PROPERTIES. They are queued after whatever schema statements the derived updater
        /// has already added.
        /// </summary>
        protected override void AddVersionUpdateCommands()
        {
            // The time is written with the current culture's short date and long time patterns.
            // FindDatabaseUpdateDate reads it back with CultureInfo.CurrentCulture, so the stored
            // text parses only under a culture with compatible patterns.
            DateTime dtNow = DateTime.Now;
            //Obtention des date et heure actuelles
            string sUpdateDateTime = "{0} {1}".ToFormatInvariant(
                                        dtNow.ToShortDateString(),
                                        dtNow.ToLongTimeString()
                                        );

            // UPDATE when the version is already known, INSERT otherwise. An UPDATE against a
            // missing property row would change nothing and leave the version unrecorded, and an
            // INSERT against an existing row would hit the PropName primary key.
            if (DatabaseWorker.DatabaseVersion.IsSet)
            {
                // NewVersion is formatted as plain text because the Value column is a string
                // column, e.g. version 12 is stored as '12'.
                Enqueue("UPDATE sys_DB_PROPERTIES SET Value='{1}' WHERE PropName='{0}';".ToFormatInvariant(DatabaseWorker.DatabaseVersionPropertyName, NewVersion));
                Enqueue("UPDATE sys_DB_PROPERTIES SET Value='{1}' WHERE PropName='{0}';".ToFormatInvariant(DatabaseWorker.DatabaseUpdateDatePropertyName, sUpdateDateTime));
            }
            else
            {
                Enqueue("INSERT sys_DB_PROPERTIES (PropName, Value) VALUES ('{0}', '{1}');".ToFormatInvariant(DatabaseWorker.DatabaseVersionPropertyName, NewVersion));
                Enqueue("INSERT sys_DB_PROPERTIES (PropName, Value) VALUES ('{0}', '{1}');".ToFormatInvariant(DatabaseWorker.DatabaseUpdateDatePropertyName, sUpdateDateTime));
            }
        }

        /// <summary>
        /// Ajoute la requête de création d'une nouvelle colonne à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="columnName">Nom de la colonne</param>
        /// <param name="dataType">Type de la colonne</param>
        protected void EnqueueCreateColumn(string tableName, string columnName, string dataType)
        {
            // Nullable by default, so the empty fill value is never used on this path.
            EnqueueCreateColumn(tableName, columnName, dataType, true, string.Empty);
        }

        /// <summary>
        /// Ajoute la requête de création d'une nouvelle colonne à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="columnName">Nom de la colonne</param>
        /// <param name="dataType">Type de la colonne</param>
        /// <param name="allowNull"><c>true</c> si la colonne peut accepter les valeurs nulles; sinon <c>false</c></param>
        /// <param name="nullFillValue">Valeur à utiliser pour le remplissage dans le cas d'une colonne qui n'accepte pas les valeurs nulles</param>
        protected void EnqueueCreateColumn(string tableName, string columnName, string dataType, bool allowNull, string nullFillValue)
        {
            // A nullable column needs only one statement; existing rows simply get NULL.
            if (allowNull)
            {
                // The data type is inserted as raw SQL, so it can carry a length or other
                // modifiers, e.g. "varchar(50)".
                const string sAddColumn = "ALTER TABLE `{0}` ADD `{1}` {2} NULL;";
                Enqueue(sAddColumn.ToFormatInvariant(tableName, columnName, dataType));
            }
            else //DonnéesNonNulle
            {
                //Création de la colonne uniquement
                const string sAddColumn = "ALTER TABLE `{0}` ADD `{1}` {2} NULL;";
                Enqueue(sAddColumn.ToFormatInvariant(tableName, columnName, dataType));

                //Remplissage de la colonne avec la valeur par défaut
                Enqueue("UPDATE `{0}` SET `{1}`={2};".ToFormatInvariant(tableName, columnName, nullFillValue));
                // This runs last, once every row holds a value. The data type must be repeated
                // because the column definition is restated here.
                Enqueue("ALTER TABLE `{0}` MODIFY COLUMN `{1}` {2} NOT NULL;".ToFormatInvariant(tableName, columnName, dataType));
            }
        }

        /// <summary>
        /// Ajoute la requête de suppression d'une colonne à la liste des requêtes à exécuter
        /// <example>Exemple de requête:
        /// ALTER TABLE `xxxxx` DROP COLUMN `yyyyy`;
        /// </example>
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="columnName">Nom de la colonne</param>
        protected void EnqueueDropColumn(string tableName, string columnName)
        {
            // Names are wrapped in backquotes, so they may contain spaces or reserved words but
            // must not contain a backquote themselves.
            Enqueue("ALTER TABLE `{0}` DROP COLUMN `{1}`;".ToFormatInvariant(tableName, columnName));
        }

        /// <summary>
        /// Ajoute la requête de suppression d'une table à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="bCheckExistence"><c>True</c> si Sqlcommand vérifie l'existance de la table pour effectuer sa suppression</param>
        protected void EnqueueDropTable(string tableName, bool bCheckExistence)
        {
            string sCommand = "DROP TABLE `{0}`;";

            // When bCheckExistence is false the plain DROP fails if the table does not exist.
            if (bCheckExistence)
            {
                sCommand = "DROP TABLE IF EXISTS `{0}`;";
            }

            Enqueue(sCommand.ToFormatInvariant(tableName));
        }

        /// <summary>
        /// Ajoute la requête de renommage d'une table à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="oldTableName">Ancien nom de la table</param>
        /// <param name="newTableName">Nouveau nom de la table</param>
        protected void EnqueueRenameTable(string oldTableName, string newTableName)
        {
            // Only the table name changes; the rows, columns and indexes are kept.
            Enqueue("ALTER TABLE `{0}` RENAME AS `{1}`;".ToFormatInvariant(oldTableName, newTableName));
        }

        /// <summary>
        /// Ajoute la requête de suppression du contenu
        /// </summary>
        /// <param name="tableName">Table</param>
        protected void EnqueueTruncateTable(string tableName)
        {
            // Every row is removed while the table definition stays.
            Enqueue("TRUNCATE TABLE `{0}`;".ToFormatInvariant(tableName));
        }

        /// <summary>
        /// Ajoute la requête de renommage d'une colonne à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="oldColumnName">Ancien nom de la colonne</param>
        /// <param name="newColumnName">Nouveau nom de la colonne</param>
        /// <param name="newColumnDataType">Nouveau type de données de la colonne</param>
        protected void EnqueueRenameColumn(string tableName, string oldColumnName, string newColumnName, string newColumnDataType)
        {
            //Création d'une nouvelle colonne
            Enqueue("ALTER TABLE `{0}` ADD `{1}` {2};".ToFormatInvariant(tableName, newColumnName, newColumnDataType));

            //Transfert des données de l'ancienne colonne vers la nouvelle
            Enqueue("UPDATE `{0}` SET `{1}`={2};".ToFormatInvariant(tableName, newColumnName, oldColumnName));

            //Suppression de l'ancienne colonne
            EnqueueDropColumn(tableName, oldColumnName);
        }

        /// <summary>
        /// Ajoute la requête de copie (schéma et données) d'une table à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="srcTableName">Nom de la table source</param>
        /// <param name="destTableName">Nom de la table de destination (nouvelle table)</param>        
        protected void EnqueueSelectInto(string srcTableName, string destTableName)
        {
            // The source is {0} and the destination {1}, the reverse of the order in the SQL text.
            Enqueue("CREATE TABLE `{1}` AS SELECT * FROM `{0}`;".ToFormatInvariant(srcTableName, destTableName));
        }

        /// <summary>
        /// Ajoute la requête de suppression d'index à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="indexName">Nom de l'index</param>
        protected void EnqueueDropIndex(string tableName, string indexName)
        {
            Enqueue("ALTER TABLE `{0}` DROP INDEX `{1}`;".ToFormatInvariant(tableName, indexName));
        }

        /// <summary>
        /// Ajoute la requête de suppression de clé primaire à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        protected void EnqueueDropPrimaryKey(string tableName)
        {
            Enqueue("ALTER TABLE `{0}` DROP PRIMARY KEY;".ToFormatInvariant(tableName));
        }

        /// <summary>
        /// Ajoute la requête de création de clé primaire à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="fields">Champs constituant la clé primaire</param>
        protected void EnqueueCreatePrimaryKey(string tableName, string fields)
        {
            // fields is inserted as raw SQL, so the caller supplies the separators and any
            // quoting, e.g. "`Id`, `Code`". The same rule applies to every index method below.
            Enqueue("ALTER TABLE `{0}` ADD PRIMARY KEY ({1});".ToFormatInvariant(tableName, fields));
        }

        /// <summary>
        /// Ajoute la requête de création d'index à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="indexName">Nom de l'index</param>
        /// <param name="fields">Champs constituant l'index</param>
        protected void EnqueueCreateIndex(string tableName, string indexName, string fields)
        {
            Enqueue("ALTER TABLE `{0}` ADD INDEX `{1}` ({2});".ToFormatInvariant(tableName, indexName, fields));
        }

        /// <summary>
        /// Ajoute la requête de création d'index unique à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="uniqueIndexName">Nom de l'index unique</param>
        /// <param name="fields">Champs constituant l'index unique</param>
        protected void EnqueueCreateUniqueIndex(string tableName, string uniqueIndexName, string fields)
        {
            Enqueue("ALTER TABLE `{0}` ADD UNIQUE INDEX `{1}` ({2});".ToFormatInvariant(tableName, uniqueIndexName, fields));
        }

        /// <summary>
        /// Ajoute la requête de création d'index texte à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="fulltextIndexName">Nom de l'index texte</param>
        /// <param name="fields">Champs constituant l'index texte</param>
        protected void EnqueueCreateFulltextIndex(string tableName, string fulltextIndexName, string fields)
        {
            Enqueue("ALTER TABLE `{0}` ADD FULLTEXT INDEX `{1}` ({2});".ToFormatInvariant(tableName, fulltextIndexName, fields));
        }

        /// <summary>
        /// Ajoute la requête de création d'index à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="spatialIndexName">Nom de l'index spatial</param>
        /// <param name="fields">Champs constituant l'index spatial</param>
        protected void EnqueueCreateSpatialIndex(string tableName, string spatialIndexName, string fields)
        {
            Enqueue("ALTER TABLE `{0}` ADD SPATIAL INDEX `{1}` ({2});".ToFormatInvariant(tableName, spatialIndexName, fields));
        }

        /// <summary>
        /// Ajoute la requête de création de clé étrangère à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="foreignKeyName">Nom de la clé étrangère</param>
        /// <param name="localFields">Champ local constituant la clé étrangère</param>
        /// <param name="foreignTable">Nom de la table étrangère</param>
        /// <param name="foreignFields">Champs constituant la clé étrangère</param>
        /// <param name="onUpdateAction">Action à exécuter en cas de mise à jour</param>
        /// <param name="onDeleteAction">Action à exécuter en cas de suppression</param>
        protected void EnqueueCreateForeignKey(string tableName, string foreignKeyName, string localFields, string foreignTable, string foreignFields, string onUpdateAction, string onDeleteAction)
        {
            // localFields is wrapped in a single pair of backquotes, so it names a single column.
            // foreignFields is inserted raw, like the index field lists. onUpdateAction and
            // onDeleteAction are raw SQL keywords, e.g. "CASCADE" or "RESTRICT".
            Enqueue("ALTER TABLE `{0}` ADD CONSTRAINT `{1}` FOREIGN KEY (`{2}`) REFERENCES `{3}` ({4}) ON UPDATE {5} ON DELETE {6};".ToFormatInvariant(tableName, foreignKeyName, localFields, foreignTable, foreignFields, onUpdateAction, onDeleteAction));
        }

        /// <summary>
        /// Ajoute la requête de suppression de clé étrangère à la liste des requêtes à exécuter
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="foreignKeyName">Nom de la clé étrangère</param>
        protected void EnqueueDropForeignKey(string tableName, string foreignKeyName)
        {
            // The constraint is identified only by the name given when it was created.
            Enqueue("ALTER TABLE `{0}` DROP CONSTRAINT `{1}`;".ToFormatInvariant(tableName, foreignKeyName));
        }
    }
}
