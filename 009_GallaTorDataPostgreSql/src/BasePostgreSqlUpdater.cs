namespace GallaTor.Data.PostgreSql
{
    using System;

    using GallaTor.Extensions;

    /// <summary>
    /// Fourni une classe de base pour la gestion des mises à jour d'une base PostgreSql
    /// </summary>
    [Obsolete("La classe n'est pas vérifiée et doit être bien codée pour faire des actions sur un base PostgreSql")]
    public abstract class BasePostgreSqlUpdater : BaseUpdater
    {
        #region Constructeurs

        /// <summary>
        /// Constructeur par defaut
        /// </summary>
        /// <param name="dbWorker">instance du <see cref="PostgreSqlWorker"/> a utilisé pour les appels à la base</param>
        /// <param name="dbChecker">instance du <see cref="IDatabaseChecker"/> utilisé pour verifier la version d'une base</param>
        /// <param name="iOldVersion">L'ancienne version de la base (depuis laquelle on va éffectué la mise à jour)</param>
        /// <param name="iNewVersion">La nouvelle version de la base (vers laquelle on va éffectué la mise à jour)</param>
        protected BasePostgreSqlUpdater(PostgreSqlWorker dbWorker, IDatabaseChecker dbChecker, int iOldVersion, int iNewVersion)
            : base(dbChecker, iOldVersion, iNewVersion)
        {
            // The worker is required because every version property name used by the queued
            // statements is read from it.
            if (dbWorker == null)
            {
                throw new ArgumentNullException("dbWorker");
            }
            this.DatabaseWorker = dbWorker;
        }
        #endregion

        #region Propriétés

        /// <summary>
        /// Propriété d'acces à l'instance du <see cref="PostgreSqlWorker"/> a utilisé pour les appels à la base
        /// </summary>
        protected PostgreSqlWorker DatabaseWorker
        {
            get;
            private set;
        }
        #endregion

        #region Méthodes Abstraites

        /// <summary>
        /// Surcharge de la methode mère pour ajouter les commandes de mise à jour a traité avec les commandes spécifique à PostgreSql
        /// </summary>
        protected override void AddVersionUpdateCommands()
        {
            // One timestamp is taken so the version and update-date rows written in this upgrade
            // carry the same instant.
            var time = DateTime.Now;
            // The date and time strings follow the current culture; only the joining format is
            // invariant, so the stored text differs between machines with different regional
            // settings.
            var currentDt = "{0} {1}".ToFormatInvariant(time.ToShortDateString(), time.ToLongTimeString());

            // An unset version means the properties rows do not exist yet, so they are inserted;
            // otherwise the existing rows are updated in place.
            if (!this.DatabaseWorker.DatabaseVersion.IsSet)
            {
                // Création des enregistrements d'information
                this.Enqueue("INSERT sys_DB_PROPERTIES (PropName, Value) VALUES ('{0}', '{1}');".ToFormatInvariant(this.DatabaseWorker.DatabaseVersionPropertyName, this.NewVersion));
                // The values are spliced into the SQL text rather than passed as parameters, so a
                // value containing a single quote ends the literal early.
                this.Enqueue("INSERT sys_DB_PROPERTIES (PropName, Value) VALUES ('{0}', '{1}');".ToFormatInvariant(this.DatabaseWorker.DatabaseUpdateDatePropertyName, currentDt));
            }
            else
            {
                // Mise à jour des enregistrements d'information
                this.Enqueue("UPDATE sys_DB_PROPERTIES SET Value='{1}' WHERE PropName='{0}';".ToFormatInvariant(this.DatabaseWorker.DatabaseVersionPropertyName, this.NewVersion));
                this.Enqueue("UPDATE sys_DB_PROPERTIES SET Value='{1}' WHERE PropName='{0}';".ToFormatInvariant(this.DatabaseWorker.DatabaseUpdateDatePropertyName, currentDt));
            }
        }
        #endregion

        #region Gestion des instructions

        /// <summary>
        /// Mets en file d'attente la création d'une colonne, la nouvelle colonne peut être nulle
        /// </summary>
        /// <param name="tableName">Nom de la table </param>
        /// <param name="columnName">Nom de la nouvelle colonne nulle</param>
        /// <param name="dataType">Nouveau type de la colonne</param>
        protected void EnqueueCreateColumn(string tableName, string columnName, string dataType)
        {
            // Shorthand for a nullable column; the fill value is ignored when nulls are allowed.
            this.EnqueueCreateColumn(tableName, columnName, dataType, true, string.Empty);
        }

        /// <summary>
        /// Mets en file d'attente la création d'une colonne
        /// </summary>
        /// <param name="tableName">Nom de la table </param>
        /// <param name="columnName">Nom de la nouvelle colonne</param>
        /// <param name="dataType">Nouveau type de la colonne</param>
        /// <param name="AllowNull">La colonne peut elle être nulle</param>
        /// <param name="NullFillValue">Valeur par defaut à mettre dans la colonne si elle ne peut pas être nulle</param>
        protected void EnqueueCreateColumn(string tableName, string columnName, string dataType, bool AllowNull, string NullFillValue)
        {
            // The else branch adds the column as nullable first, fills every row, then tightens it
            // to NOT NULL, because adding a NOT NULL column to a table that already holds rows
            // would leave those rows without a value.
            if (AllowNull)
            {
                string stmCrt1 = "ALTER TABLE `{0}` ADD `{1}` {2} NULL;";

                this.Enqueue(stmCrt1.ToFormatInvariant(tableName, columnName, dataType));
            }
            else
            {
                string stmCrt1 = "ALTER TABLE `{0}` ADD `{1}` {2} NULL;";
                this.Enqueue(stmCrt1.ToFormatInvariant(tableName, columnName, dataType));
                // NullFillValue is inserted without quotes, so a text fill value must carry its
                // own quotes, for example "'n/a'"; a number such as "0" works as given.
                this.Enqueue("UPDATE `{0}` SET `{1}`={2};".ToFormatInvariant(tableName, columnName, NullFillValue));
                // This step must come after the UPDATE; if it runs first, any row still null makes
                // the constraint fail.
                this.Enqueue("ALTER TABLE `{0}` ALTER COLUMN `{1}` {2} NOT NULL;".ToFormatInvariant(tableName, columnName, dataType));
            }
        }

        /// <summary>
        /// Supprime une colonne
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="columnName">Nom de la colonne</param>
        protected void EnqueueDropColumn(string tableName, string columnName)
        {
            this.Enqueue("ALTER TABLE `{0}` DROP COLUMN `{1}`;".ToFormatInvariant(tableName, columnName));
        }

        /// <summary>
        /// Supprime une table
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="bCheckExistence">Verifie si la table existe avant de tenter la suppression</param>
        protected void EnqueueDropTable(string tableName, bool bCheckExistence)
        {
            // Names are wrapped in backticks in every statement built here; table and column names
            // are spliced in as given, with no escaping.
            string stmtDroptTable = "DROP TABLE `{0}`;";

            if (bCheckExistence)
            {
                // The existence check is prepended as a prefix to the DROP statement, so both are
                // queued as a single statement string.
                stmtDroptTable = "IF EXISTS (SELECT * INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME='{0}') " + stmtDroptTable;
            }

            this.Enqueue(stmtDroptTable.ToFormatInvariant(tableName));
        }

        /// <summary>
        /// Renomme une table
        /// </summary>
        /// <param name="oldTableName">Ancien nom de la table</param>
        /// <param name="newTableName">Nouveau nom de la table</param>
        protected void EnqueueRenameTable(string oldTableName, string newTableName)
        {
            // Only the table name changes; the column layout stays as it is.
            this.Enqueue("ALTER TABLE `{0}` RENAME AS `{1}`;".ToFormatInvariant(oldTableName, newTableName));
        }

        /// <summary>
        /// Vide une table
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        protected void EnqueueTruncateTable(string tableName)
        {
            this.Enqueue("TRUNCATE TABLE `{0}`;".ToFormatInvariant(tableName));
        }

        /// <summary>
        /// Renomme une colonne
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="oldColumnName">Ancien nom de la colonne</param>
        /// <param name="newColumnName">Nouveau nom de la colonne</param>
        /// <param name="newColumnDataType">Nouveau type de données de la colonne</param>
        protected void EnqueueRenameColumn(string tableName, string oldColumnName, string newColumnName, string newColumnDataType)
        {
            // ajoute la colonne avec le nouveau nom/type
            this.Enqueue("ALTER TABLE `{0}` ADD `{1}` {2};".ToFormatInvariant(tableName, newColumnName, newColumnDataType));
            // Recopie les valeurs de l'ancienne colonne dans la nouvelle
            this.Enqueue("UPDATE `{0}` SET `{1}`={2};".ToFormatInvariant(tableName, newColumnName, oldColumnName));
            // Supprime l'ancienne colonne
            this.Enqueue("ALTER TABLE `{0}` DROP COLUMN `{1}`;".ToFormatInvariant(tableName, oldColumnName));
        }

        /// <summary>
        /// Duplique le contenu d'une table dans une nouvelle
        /// </summary>
        /// <param name="srcTableName">Nom de la table à copier</param>
        /// <param name="destTableName">Nom de la table à créer</param>
        protected void EnqueueSelectInto(string srcTableName, string destTableName)
        {
            // Placeholder {1} is the destination and {0} the source, the reverse of the parameter
            // order.
            this.Enqueue("SELECT * INTO `{1}` FROM `{0}`;".ToFormatInvariant(srcTableName, destTableName));
        }

        /// <summary>
        /// Supprime un index
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="indexName">Nom de l'indes</param>
        protected void EnqueueDropIndex(string tableName, string indexName)
        {
            this.Enqueue("ALTER TABLE `{0}` DROP INDEX `{1}`;".ToFormatInvariant(tableName, indexName));
        }

        /// <summary>
        /// Supprime une clef primaire
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        protected void EnqueueDropPrimaryKey(string tableName)
        {
            this.Enqueue("ALTER TABLE `{0}` DROP PRIMARY KEY;".ToFormatInvariant(tableName));
        }

        /// <summary>
        /// Créée une clef primaire
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="fields">Noms des colonnes constituant la clef primaire</param>
        protected void EnqueueCreatePrimaryKey(string tableName, string fields)
        {
            // fields is spliced in unwrapped, so several columns are given as one comma-separated
            // string, for example "a, b".
            this.Enqueue("ALTER TABLE `{0}` ADD PRIMARY KEY ({1});".ToFormatInvariant(tableName, fields));
        }

        /// <summary>
        /// Créée un index
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="indexName">Nom de l'index</param>
        /// <param name="fields">Noms des colonnes constituant l'index</param>
        protected void EnqueueCreateIndex(string tableName, string indexName, string fields)
        {
            this.Enqueue("ALTER TABLE `{0}` ADD INDEX `{1}` ({2});".ToFormatInvariant(tableName, indexName, fields));
        }

        /// <summary>
        /// Créée un index unique
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="uniqueIndexName">Nom de l'index</param>
        /// <param name="fields">Noms des colonnes constituant l'index</param>
        protected void EnqueueCreateUniqueIndex(string tableName, string uniqueIndexName, string fields)
        {
            this.Enqueue("ALTER TABLE `{0}` ADD UNIQUE INDEX `{1}` ({2});".ToFormatInvariant(tableName, uniqueIndexName, fields));
        }

        /// <summary>
        /// Créée un index plein texte
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="fulltextIndexName">Nom de l'index</param>
        /// <param name="fields">Noms des colonnes constituant l'index</param>
        protected void EnqueueCreateFulltextIndex(string tableName, string fulltextIndexName, string fields)
        {
            this.Enqueue("ALTER TABLE `{0}` ADD FULLTEXT INDEX `{1}` ({2});".ToFormatInvariant(tableName, fulltextIndexName, fields));
        }

        /// <summary>
        /// Créée un index spatial
        /// </summary>
        /// <param name="tableName">Nom de la table</param>
        /// <param name="spatialIndexName">Nom de l'index</param>
        /// <param name="fields">Noms des colonnes constituant l'index</param>
        protected void EnqueueCreateSpatialIndex(string tableName, string spatialIndexName, string fields)
        {
            this.Enqueue("ALTER TABLE `{0}` ADD SPATIAL INDEX `{1}` ({2});".ToFormatInvariant(tableName, spatialIndexName, fields));
        }

        /// <summary>
        /// Créée une clef étrangère
        /// </summary>
        /// <param name="tableName">Nom de la table locale</param>
        /// <param name="foreignKeyName">Nom de la clef</param>
        /// <param name="localFields">Nom du ou des champs locaux</param>
        /// <param name="foreignTable">Nom de la table distante</param>
        /// <param name="foreignFields">Nom du ou des champs de la table distante</param>
        /// <param name="onUpdateAction">Action à la mise à jour du champ reference</param>
        /// <param name="onDeleteAction">Action à la suppression du champ reference</param>
        protected void EnqueueCreateForeignKey(string tableName, string foreignKeyName, string localFields, string foreignTable, string foreignFields, string onUpdateAction, string onDeleteAction)
        {
            // localFields is wrapped as a single name while foreignFields is not, so a
            // multi-column local key cannot be passed as a comma-separated list here.
            this.Enqueue("ALTER TABLE `{0}` ADD CONSTRAINT `{1}` FOREIGN KEY (`{2}`) REFERENCES `{3}` ({4}) ON UPDATE {5} ON DELETE {6};".ToFormatInvariant(tableName, foreignKeyName, localFields, foreignTable, foreignFields, onUpdateAction, onDeleteAction));
        }

        /// <summary>
        /// Supprime une clef étrangère
        /// </summary>
        /// <param name="tableName">Nom de la table locale</param>
        /// <param name="foreignKeyName">Nom de la clef</param>
        protected void EnqueueDropForeignKey(string tableName, string foreignKeyName)
        {
            this.Enqueue("ALTER TABLE `{0}` DROP CONSTRAINT `{1}`;".ToFormatInvariant(tableName, foreignKeyName));
        }

        #endregion
    }
}
