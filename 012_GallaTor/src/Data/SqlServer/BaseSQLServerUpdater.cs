namespace GallaTor.Data.SqlServer
{
    using System;

    using GallaTor.Core;
    using GallaTor.Extensions;

    /// <summary>
    /// Base class for database structure updater
    /// </summary>
    public abstract class BaseSqlServerUpdater : BaseUpdater
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="BaseSqlServerUpdater"/> class.
        /// </summary>
        /// <param name="dbWorker">Database worker to use.</param>
        /// <param name="dbChecker">Database checker to use.</param>
        /// <param name="iOldVersion">Old Database version as an integer.</param>
        /// <param name="iNewVersion">New Database version as an integer.</param>
        /// <exception cref="ArgumentNullException">Argument will throw exception if it is null.</exception>
        protected BaseSqlServerUpdater(SqlServerWorker dbWorker, IDatabaseChecker dbChecker, int iOldVersion, int iNewVersion) : base(dbChecker, iOldVersion, iNewVersion)
        {
            // Checked here because every Enqueue helper below reads DatabaseWorker for property
            // names and date formatting; without the check a null worker would only fail later, on
            // first use.
            if (dbWorker == null)
            {
                throw new ArgumentNullException("dbWorker");
            }

            DatabaseWorker = dbWorker;
        }

        /// <summary>
        /// Gets the database worker.
        /// </summary>
        /// <value>The database worker.</value>
        protected SqlServerWorker DatabaseWorker { get; private set; }

        /// <summary>
        /// Fill commands which will update the database version and update date.
        /// </summary>
        protected override void AddVersionUpdateCommands()
        {
            // Local time from the machine running the upgrade, not server time; the stamp records
            // when the script was generated, not when it ran.
            DateTime dt = DateTime.Now;
            // The culture-dependent short date and long time are joined with a space, e.g. date
            // "01/02/2024" and time "14:05:09" give "01/02/2024 14:05:09"; the stored text
            // therefore varies with the client's culture.
            string spDateValue = "{0} {1}".ToFormatInvariant(dt.ToShortDateString(), dt.ToLongTimeString());

            // Add sql commands
            if (!DatabaseWorker.DatabaseVersion.IsSet)
            {
                // sp_addextendedproperty fails if the property already exists, so the add form is
                // used only while no version has been recorded.
                Enqueue("EXEC sys.sp_addextendedproperty @name='{0}', @value='{1}';".ToFormatInvariant(DatabaseWorker.DatabaseVersionPropertyName, NewVersion));
                // The update date is created together with the version, so both properties either
                // exist or do not exist.
                Enqueue("EXEC sys.sp_addextendedproperty @name='{0}', @value='{1}';".ToFormatInvariant(DatabaseWorker.DatabaseUpdateDatePropertyName, spDateValue));
            }
            else
            {
                // sp_updateextendedproperty fails when the property is missing, which is why this
                // branch depends on DatabaseVersion.IsSet.
                Enqueue("EXEC sys.sp_updateextendedproperty @name='{0}', @value='{1}';".ToFormatInvariant(DatabaseWorker.DatabaseVersionPropertyName, NewVersion));
                Enqueue("EXEC sys.sp_updateextendedproperty @name='{0}', @value='{1}';".ToFormatInvariant(DatabaseWorker.DatabaseUpdateDatePropertyName, spDateValue));
            }
        }

        /// <summary>
        /// Format a string to be used as date in an sql statement.
        /// </summary>
        /// <param name="year">Year.</param>
        /// <param name="month">Month.</param>
        /// <param name="day">Day.</param>
        /// <param name="hour">Hour.</param>
        /// <param name="minute">Minute.</param>
        /// <param name="second">Second.</param>
        /// <returns>
        /// Sql formatted date.
        /// </returns>
        protected string FormatSqlDate(int year, int month, int day, int hour, int minute, int second)
        {
            return DatabaseWorker.FormatSqlDate(year, month, day, hour, minute, second);
        }

        /// <summary>
        /// Format a string to be used as date in an sql statement.
        /// </summary>
        /// <param name="year">Year.</param>
        /// <param name="month">Month.</param>
        /// <param name="day">Day.</param>
        /// <returns>
        /// Sql formatted date.
        /// </returns>
        protected string FormatSqlDate(int year, int month, int day)
        {
            return DatabaseWorker.FormatSqlDate(year, month, day);
        }

        /// <summary>
        /// Format a string to be used as date in an sql statement.
        /// </summary>
        /// <param name="dt">Date time to use.</param>
        /// <returns>
        /// Sql formatted date.
        /// </returns>
        protected string FormatSqlDate(DateTime dt)
        {
            return DatabaseWorker.FormatSqlDate(dt);
        }

        /// <summary>
        /// Adds the sql statement in the sql commands queue. It will first add the information needed for ApplyChanges MessageBox to work.
        /// </summary>
        /// <param name="sql">SQL statement.</param>
        protected void EnqueueWithInfo(string sql)
        {
            // The two leading "--" comment lines carry the target version and creator message
            // ahead of the statement. The SQL still runs unchanged, and ApplyChanges can show
            // where the script came from.
            Enqueue(string.Concat(
                    "-- ",
                    DatabaseWorker.DatabaseVersionPropertyName,
                    " = ",
                    NewVersion.ToString(),
                    System.Environment.NewLine,
                    CB_Data_SqlServer.BaseSqlServerUpdater_EnqueueWithInfo_CreatorMessage,
                    System.Environment.NewLine,
                    sql));
        }

        /// <summary>
        /// Generate the command to add a column to a table.
        /// </summary>
        /// <param name="tableSchema">Table schema.</param>
        /// <param name="tableName">Table name.</param>
        /// <param name="columnName">Column name.</param>
        /// <param name="dataType">Column data type (as in SQL).</param>
        /// <param name="bCheckExistence">Whether to check existence before adding.</param>
        protected void EnqueueCreateColumn(string tableSchema, string tableName, string columnName, string dataType, bool bCheckExistence)
        {
            // Defaults to a nullable column with no fill value; the fill value is used only when
            // allowNull is false.
            EnqueueCreateColumn(tableSchema, tableName, columnName, dataType, bCheckExistence, true, string.Empty);
        }

        /// <summary>
        /// Generate the command to add a column to a table.
        /// </summary>
        /// <param name="tableSchema">Table schema.</param>
        /// <param name="tableName">Table name.</param>
        /// <param name="columnName">Column name.</param>
        /// <param name="dataType">Column data type (as in SQL).</param>
        /// <param name="bCheckExistence">Whether to check existence before adding.</param>
        /// <param name="allowNull">Whether to allow null.</param>
        /// <param name="nullFillValue">Null fill value.</param>
        protected void EnqueueCreateColumn(string tableSchema, string tableName, string columnName, string dataType, bool bCheckExistence, bool allowNull, string nullFillValue)
        {
            string addSql;
            if (allowNull)
            {
                // Placeholders: {0} schema, {1} table, {2} column, {3} SQL type. The existence
                // test matches only on the first three, so a column with the same name but a
                // different type is left unchanged.
                addSql = "ALTER TABLE {0}.{1} ADD {2} {3} NULL;";
                if (bCheckExistence)
                {
                    addSql = "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA='{0}' AND TABLE_NAME='{1}' AND COLUMN_NAME='{2}') " + System.Environment.NewLine
                        + "BEGIN" + System.Environment.NewLine
                        + "  " + addSql + System.Environment.NewLine
                        + "END";
                }

                // Add sql commands
                Enqueue(addSql.ToFormatInvariant(tableSchema, tableName, columnName, dataType));
            }
            else
            {
                // For a NOT NULL column the column is first added as nullable, then filled, then
                // altered, because adding a NOT NULL column without a default fails on a table
                // that already has rows.
                addSql = "ALTER TABLE {0}.{1} ADD {2} {3} NULL;";
                if (bCheckExistence)
                {
                    addSql = "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA='{0}' AND TABLE_NAME='{1}' AND COLUMN_NAME='{2}') " + System.Environment.NewLine
                          + "BEGIN" + System.Environment.NewLine
                          + "  " + addSql + System.Environment.NewLine
                          + "END";
                }

                // Add sql commands
                Enqueue(addSql.ToFormatInvariant(tableSchema, tableName, columnName, dataType));
                // nullFillValue is inserted as raw SQL, so string literals must include their own
                // quotes, e.g. "'N/A'", while numbers are passed bare, e.g. "0". Only null rows
                // are filled; existing values are kept.
                Enqueue("UPDATE {0}.{1} SET {2}={3} WHERE {2} IS NULL;".ToFormatInvariant(tableSchema, tableName, columnName, nullFillValue));
                // This runs even when the existence check skipped the ADD, so an existing column
                // still has its nulls filled and is switched to NOT NULL.
                Enqueue("ALTER TABLE {0}.{1} ALTER COLUMN {2} {3} NOT NULL;".ToFormatInvariant(tableSchema, tableName, columnName, dataType));
            }
        }

        /// <summary>
        /// Generate the command to drop a column in a table.
        /// </summary>
        /// <param name="tableSchema">Table schema.</param>
        /// <param name="tableName">Table name.</param>
        /// <param name="columnName">Column name.</param>
        /// <param name="bCheckExistence">Whether to check existence before dropping.</param>
        protected void EnqueueDropColumn(string tableSchema, string tableName, string columnName, bool bCheckExistence)
        {
            string dropSql = "ALTER TABLE {0}.{1} DROP COLUMN {2};";
            if (bCheckExistence)
            {
                dropSql = "IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA='{0}' AND TABLE_NAME='{1}' AND COLUMN_NAME='{2}') " + System.Environment.NewLine
                        + "BEGIN" + System.Environment.NewLine
                        + "  " + dropSql + System.Environment.NewLine
                        + "END";
            }

            // Add sql commands
            Enqueue(dropSql.ToFormatInvariant(tableSchema, tableName, columnName));
        }

        /// <summary>
        /// Generate the command to drop a table.
        /// </summary>
        /// <param name="tableName">Table name.</param>
        /// <param name="bCheckExistence">Whether to check existence before dropping.</param>
        protected void EnqueueDropTable(string tableName, bool bCheckExistence)
        {
            string dropSql = "DROP TABLE {0};";
            if (bCheckExistence)
            {
                // OBJECT_ID resolves the name given, so tableName may be schema-qualified; the
                // check matches user tables only, not views with the same name.
                dropSql = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsUserTable') = 1) " + dropSql;
            }

            // Add sql commands
            Enqueue(dropSql.ToFormatInvariant(tableName));
        }

        /// <summary>
        /// Generates the command to rename a table in a schema.
        /// </summary>
        /// <param name="fullOldTableName">Old full table name.</param>
        /// <param name="newTableName">New table name.</param>
        protected void EnqueueRenameTable(string fullOldTableName, string newTableName)
        {
            // sp_rename takes the new name without a schema, e.g. 'dbo.Old' and 'New', and the
            // object stays in its original schema.
            Enqueue("EXEC sp_rename '{0}', '{1}', 'OBJECT';".ToFormatInvariant(fullOldTableName, newTableName));
        }

        /// <summary>
        /// Generates the command to truncate a table.
        /// </summary>
        /// <param name="tableName">Table name.</param>
        protected void EnqueueTruncateTable(string tableName)
        {
            Enqueue("TRUNCATE TABLE {0};".ToFormatInvariant(tableName));
        }

        /// <summary>
        /// Generates the command to rename a field in a table.
        /// </summary>
        /// <param name="fullOldFieldName">Full old field name, schema.table.field.</param>
        /// <param name="newFieldName">New field name, without schema nor table.</param>
        protected void EnqueueRenameField(string fullOldFieldName, string newFieldName)
        {
            // The old name must be schema.table.field, but the new name is the bare column name,
            // e.g. 'dbo.T.Old' and 'New'.
            Enqueue("EXEC sp_rename '{0}', '{1}', 'COLUMN';".ToFormatInvariant(fullOldFieldName, newFieldName));
        }

        /// <summary>
        /// Enqueues insert into SQL statement.
        /// </summary>
        /// <param name="srcTableName">Source table name.</param>
        /// <param name="destTableName">Destination table name.</param>
        protected void EnqueueInsertInto(string srcTableName, string destTableName)
        {
            // The arguments are swapped in the template: {1} is the destination and {0} the
            // source. SELECT INTO creates the destination and fails if it already exists.
            Enqueue("SELECT * INTO {1} FROM {0};".ToFormatInvariant(srcTableName, destTableName));
        }

        /// <summary>
        /// Generates the command to drop an index.
        /// </summary>
        /// <param name="tableName">Containing table name.</param>
        /// <param name="indexName">Index name.</param>
        /// <param name="bCheckExistence">Do check if index exists before deleting it.</param>
        protected void EnqueueDropIndex(string tableName, string indexName, bool bCheckExistence)
        {
            string dropSql = "DROP INDEX {0} ON {1};";
            if (bCheckExistence)
            {
                // The existence test matches the index name in any table, so an index with the
                // same name on another table makes this branch run the DROP.
                dropSql = "IF EXISTS (SELECT * FROM sys.indexes WHERE name='{0}') " + System.Environment.NewLine
                    + "BEGIN" + System.Environment.NewLine
                    + "  " + dropSql + System.Environment.NewLine
                    + "END";
            }

            // Argument order follows the template placeholders: index first, then table.
            Enqueue(dropSql.ToFormatInvariant(indexName, tableName));
        }

        /// <summary>
        /// Generates the command to drop a primary clustered key.
        /// </summary>
        /// <param name="tableName">Containing table name.</param>
        /// <param name="primaryKeyName">Primary key name.</param>
        /// <param name="bCheckExistence">Do check if primary key exists before deleting it.</param>
        protected void EnqueueDropPrimaryKey(string tableName, string primaryKeyName, bool bCheckExistence)
        {
            string dropSql = "ALTER TABLE {1} DROP CONSTRAINT {0};";
            if (bCheckExistence)
            {
                // Matches any primary key with this name, whatever table it belongs to.
                dropSql = "IF EXISTS (SELECT * FROM sys.objects WHERE name='{0}' AND type='PK') " + System.Environment.NewLine
                    + "BEGIN" + System.Environment.NewLine
                    + "  " + dropSql + System.Environment.NewLine
                    + "END";
            }

            Enqueue(dropSql.ToFormatInvariant(primaryKeyName, tableName));
        }

        /// <summary>
        /// Generates the command to create a primary key.
        /// </summary>
        /// <param name="tableName">Containing table name.</param>
        /// <param name="primaryKeyName">Primary key name.</param>
        /// <param name="fields">Fields names as CSV string.</param>
        /// <param name="fileGroup">File group name.</param>
        protected void EnqueueCreatePrimaryKey(string tableName, string primaryKeyName, string fields, string fileGroup)
        {
            // fileGroup is wrapped in square brackets, so it must be passed without brackets, e.g.
            // "PRIMARY".
            Enqueue("ALTER TABLE {0} ADD CONSTRAINT {1} PRIMARY KEY CLUSTERED ({2}) WITH (PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [{3}];".ToFormatInvariant(tableName, primaryKeyName, fields, fileGroup));
        }

        /// <summary>
        /// Generates the command to create a unique index.
        /// </summary>
        /// <param name="tableName">Containing table name.</param>
        /// <param name="uniqueIndexName">Unique index name.</param>
        /// <param name="fields">Fields names as CSV string.</param>
        /// <param name="fileGroup">File group name.</param>
        protected void EnqueueCreateUniqueIndex(string tableName, string uniqueIndexName, string fields, string fileGroup)
        {
            Enqueue("CREATE UNIQUE NONCLUSTERED INDEX {1} ON {0} ({2}) WITH (PAD_INDEX = OFF, DROP_EXISTING = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [{3}];".ToFormatInvariant(tableName, uniqueIndexName, fields, fileGroup));
        }

        /// <summary>
        /// Generates the command to create a clustered index.
        /// </summary>
        /// <param name="tableName">Containing table name.</param>
        /// <param name="indexName">Index name.</param>
        /// <param name="fields">Fields names as CSV string.</param>
        /// <param name="fileGroup">File group name.</param>
        protected void EnqueueCreateClusteredIndex(string tableName, string indexName, string fields, string fileGroup)
        {
            Enqueue("CREATE CLUSTERED INDEX {1} ON {0} ({2}) WITH (PAD_INDEX = OFF, DROP_EXISTING = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [{3}];".ToFormatInvariant(tableName, indexName, fields, fileGroup));
        }

        /// <summary>
        /// Generates the command to create an index.
        /// </summary>
        /// <param name="tableName">Containing table name.</param>
        /// <param name="indexName">Index name.</param>
        /// <param name="fields">Fields names as CSV string.</param>
        /// <param name="fileGroup">File group name.</param>
        protected void EnqueueCreateIndex(string tableName, string indexName, string fields, string fileGroup)
        {
            Enqueue("CREATE NONCLUSTERED INDEX {1} ON {0} ({2}) WITH (PAD_INDEX = OFF, DROP_EXISTING = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [{3}];".ToFormatInvariant(tableName, indexName, fields, fileGroup));
        }

        /// <summary>
        /// Generates the command to create a foreign key.
        /// </summary>
        /// <param name="tableName">Containing table name.</param>
        /// <param name="foreignKeyName">Foreign key name.</param>
        /// <param name="localFields">Containing table field(s).</param>
        /// <param name="foreignTable">Foreign table name.</param>
        /// <param name="foreignFields">Foreign table field(s).</param>
        /// <param name="onUpdateAction">Action to do when a foreign key changes. (i.e. "NO ACTION", "CASCADE")</param>
        /// <param name="onDeleteAction">Action to do when a foreign key is deleted. (i.e. "NO ACTION", "CASCADE")</param>
        protected void EnqueueCreateForeignKey(string tableName, string foreignKeyName, string localFields, string foreignTable, string foreignFields, string onUpdateAction, string onDeleteAction)
        {
            // onUpdateAction and onDeleteAction are inserted verbatim as SQL keywords, e.g. "NO
            // ACTION" or "CASCADE".
            Enqueue("ALTER TABLE {0} ADD CONSTRAINT {1} FOREIGN KEY ({2}) REFERENCES {3} ({4}) ON UPDATE {5} ON DELETE {6};".ToFormatInvariant(tableName, foreignKeyName, localFields, foreignTable, foreignFields, onUpdateAction, onDeleteAction));
        }

        /// <summary>
        /// Generates the command to drop a foreign key.
        /// </summary>
        /// <param name="tableName">Containing table name.</param>
        /// <param name="foreignKeyName">Foreign key name.</param>
        protected void EnqueueDropForeignKey(string tableName, string foreignKeyName)
        {
            Enqueue("ALTER TABLE {0} DROP CONSTRAINT {1};".ToFormatInvariant(tableName, foreignKeyName));
        }

        /// <summary>
        /// Generates the command to add table description.
        /// </summary>
        /// <param name="schema">Table/View schema.</param>
        /// <param name="tableName">Name of the table.</param>
        /// <param name="description">The description.</param>
        protected void EnqueueAddTableDescription(string schema, string tableName, string description)
        {
            // The description is put inside N'...' without escaping, so a single quote in it ends
            // the literal and breaks the statement.
            Enqueue("EXEC sp_addextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'TABLE', N'{2}';".ToFormatInvariant(description, schema, tableName));
        }

        /// <summary>
        /// Generates the command to update table description.
        /// </summary>
        /// <param name="schema">Table/View schema.</param>
        /// <param name="tableName">Name of the table.</param>
        /// <param name="description">The description.</param>
        protected void EnqueueUpdateTableDescription(string schema, string tableName, string description)
        {
            // sp_updateextendedproperty requires the description to exist already; use the Add
            // variant for a new one.
            Enqueue("EXEC sp_updateextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'TABLE', N'{2}';".ToFormatInvariant(description, schema, tableName));
        }

        /// <summary>
        /// Generates the command to drop table description.
        /// </summary>
        /// <param name="schema">Table/View schema.</param>
        /// <param name="tableName">Name of the table.</param>
        protected void EnqueueDropTableDescription(string schema, string tableName)
        {
            // sp_dropextendedproperty fails when no description exists; there is no existence
            // check here.
            Enqueue("EXEC sp_dropextendedproperty 'MS_Description', N'SCHEMA', N'{0}', N'TABLE', N'{1}';".ToFormatInvariant(schema, tableName));
        }

        /// <summary>
        /// Generates the command to add column description.
        /// </summary>
        /// <param name="schema">Table/View schema.</param>
        /// <param name="tableName">Name of the table.</param>
        /// <param name="columnName">Name of the column.</param>
        /// <param name="description">The description.</param>
        protected void EnqueueAddColumnDescription(string schema, string tableName, string columnName, string description)
        {
            Enqueue("EXEC sp_addextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'TABLE', N'{2}', N'COLUMN', N'{3}';".ToFormatInvariant(description, schema, tableName, columnName));
        }

        /// <summary>
        /// Generates the command to update column description.
        /// </summary>
        /// <param name="schema">Table/View schema.</param>
        /// <param name="tableName">Name of the table.</param>
        /// <param name="columnName">Name of the column.</param>
        /// <param name="description">The description.</param>
        protected void EnqueueUpdateColumnDescription(string schema, string tableName, string columnName, string description)
        {
            Enqueue("EXEC sp_updateextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'TABLE', N'{2}', N'COLUMN', N'{3}';".ToFormatInvariant(description, schema, tableName, columnName));
        }

        /// <summary>
        /// Generates the command to drop column description.
        /// </summary>
        /// <param name="schema">Table/View schema.</param>
        /// <param name="tableName">Name of the table.</param>
        /// <param name="columnName">Name of the column.</param>
        protected void EnqueueDropColumnDescription(string schema, string tableName, string columnName)
        {
            Enqueue("EXEC sp_dropextendedproperty 'MS_Description', N'SCHEMA', N'{0}', N'TABLE', N'{1}', N'COLUMN', N'{2}';".ToFormatInvariant(schema, tableName, columnName));
        }

        /// <summary>
        /// Generates the command to drop a view.
        /// </summary>
        /// <param name="viewName">View name.</param>
        /// <param name="bCheckExistence">Whether to check existence before dropping.</param>
        protected void EnqueueDropView(string viewName, bool bCheckExistence)
        {
            string dropSql = "DROP VIEW {0};";
            if (bCheckExistence)
            {
                // OBJECTPROPERTY IsView limits the check to views, so a table with the same name
                // is never dropped by this statement.
                dropSql = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsView') = 1) " + dropSql;
            }

            // Add sql commands
            Enqueue(dropSql.ToFormatInvariant(viewName));
        }

        /// <summary>
        /// Generates the command to add view description.
        /// </summary>
        /// <param name="schema">Table/View schema.</param>
        /// <param name="viewName">Name of the view.</param>
        /// <param name="description">The description.</param>
        protected void EnqueueAddViewDescription(string schema, string viewName, string description)
        {
            Enqueue("EXEC sp_addextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'VIEW', N'{2}';".ToFormatInvariant(description, schema, viewName));
        }

        /// <summary>
        /// Generates the command to update view description.
        /// </summary>
        /// <param name="schema">Table/View schema.</param>
        /// <param name="viewName">Name of the view.</param>
        /// <param name="description">The description.</param>
        protected void EnqueueUpdateViewDescription(string schema, string viewName, string description)
        {
            Enqueue("EXEC sp_updateextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'VIEW', N'{2}';".ToFormatInvariant(description, schema, viewName));
        }

        /// <summary>
        /// Generates the command to drop view description.
        /// </summary>
        /// <param name="schema">Table/View schema.</param>
        /// <param name="viewName">Name of the view.</param>
        protected void EnqueueDropViewDescription(string schema, string viewName)
        {
            Enqueue("EXEC sp_dropextendedproperty 'MS_Description', N'SCHEMA', N'{0}', N'VIEW', N'{1}';".ToFormatInvariant(schema, viewName));
        }

        /// <summary>
        /// Generates the command to drop a stored procedure.
        /// </summary>
        /// <param name="procName">Stored procedure name.</param>
        /// <param name="bCheckExistence">Whether to check existence before dropping.</param>
        protected void EnqueueDropProcedure(string procName, bool bCheckExistence)
        {
            string dropSql = "DROP PROCEDURE {0};";
            if (bCheckExistence)
            {
                // IsProcedure limits the check to procedures; functions need EnqueueDropFunction.
                dropSql = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsProcedure') = 1) " + dropSql;
            }

            // Add sql commands
            Enqueue(dropSql.ToFormatInvariant(procName));
        }

        /// <summary>
        /// Generates the command to add procedure description.
        /// </summary>
        /// <param name="schema">Table/View schema.</param>
        /// <param name="procName">Name of the sp.</param>
        /// <param name="description">The description.</param>
        protected void EnqueueAddProcedureDescription(string schema, string procName, string description)
        {
            Enqueue("EXEC sp_addextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'PROCEDURE', N'{2}';".ToFormatInvariant(description, schema, procName));
        }

        /// <summary>
        /// Generates the command to update sp description.
        /// </summary>
        /// <param name="schema">Table/View schema.</param>
        /// <param name="procName">Name of the sp.</param>
        /// <param name="description">The description.</param>
        protected void EnqueueUpdateProcedureDescription(string schema, string procName, string description)
        {
            Enqueue("EXEC sp_updateextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'PROCEDURE', N'{2}';".ToFormatInvariant(description, schema, procName));
        }

        /// <summary>
        /// Generates the command to drop procedure description.
        /// </summary>
        /// <param name="schema">Table/View schema.</param>
        /// <param name="procName">Name of the sp.</param>
        protected void EnqueueDropProcedureDescription(string schema, string procName)
        {
            Enqueue("EXEC sp_dropextendedproperty 'MS_Description', N'SCHEMA', N'{0}', N'PROCEDURE', N'{1}';".ToFormatInvariant(schema, procName));
        }

        /// <summary>
        /// Generates the command to drop a function.
        /// </summary>
        /// <param name="schema">Function schema.</param>
        /// <param name="funcName">Function name.</param>
        /// <param name="bCheckExistence">Whether to check existence before dropping.</param>
        protected void EnqueueDropFunction(string schema, string funcName, bool bCheckExistence)
        {
            string dropSql = "DROP FUNCTION {0}.{1};";
            if (bCheckExistence)
            {
                // Unlike the other drop checks, this looks up INFORMATION_SCHEMA.ROUTINES by
                // schema and name, which is why schema and name are passed separately.
                dropSql = "IF EXISTS (SELECT 1 FROM Information_schema.Routines WHERE Specific_schema = '{0}'  AND specific_name = '{1}' AND Routine_Type = 'FUNCTION') " + dropSql;
            }

            // Add sql commands
            Enqueue(dropSql.ToFormatInvariant(schema, funcName));
        }

        /// <summary>
        /// Generates the command to add function description.
        /// </summary>
        /// <param name="schema">Function schema.</param>
        /// <param name="funcName">Name of the function.</param>
        /// <param name="description">The description.</param>
        protected void EnqueueAddFunctionDescription(string schema, string funcName, string description)
        {
            Enqueue("EXEC sp_addextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'FUNCTION', N'{2}';".ToFormatInvariant(description, schema, funcName));
        }

        /// <summary>
        /// Generates the command to update function description.
        /// </summary>
        /// <param name="schema">Function schema.</param>
        /// <param name="funcName">Name of the function.</param>
        /// <param name="description">The description.</param>
        protected void EnqueueUpdateFunctionDescription(string schema, string funcName, string description)
        {
            Enqueue("EXEC sp_updateextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'FUNCTION', N'{2}';".ToFormatInvariant(description, schema, funcName));
        }

        /// <summary>
        /// Generates the command to drop function description.
        /// </summary>
        /// <param name="schema">Function schema.</param>
        /// <param name="funcName">Name of the function.</param>
        protected void EnqueueDropFunctionDescription(string schema, string funcName)
        {
            Enqueue("EXEC sp_dropextendedproperty 'MS_Description', N'SCHEMA', N'{0}', N'FUNCTION', N'{1}';".ToFormatInvariant(schema, funcName));
        }

        /// <summary>
        /// Generates the command to drop a trigger.
        /// </summary>
        /// <param name="trName">Trigger name.</param>
        /// <param name="bCheckExistence">Whether to check existence before dropping.</param>
        protected void EnqueueDropTrigger(string trName, bool bCheckExistence)
        {
            string dropSql = "DROP TRIGGER {0};";
            if (bCheckExistence)
            {
                // Trigger descriptions are attached at table level, so dropping the trigger is
                // separate from EnqueueDropTriggerDescription.
                dropSql = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsTrigger') = 1) " + dropSql;
            }

            // Add sql commands
            Enqueue(dropSql.ToFormatInvariant(trName));
        }

        /// <summary>
        /// Generates the command to add trigger description.
        /// </summary>
        /// <param name="tableName">Containing table name.</param>
        /// <param name="schema">Trigger schema.</param>
        /// <param name="trName">Name of the trigger.</param>
        /// <param name="description">The description.</param>
        protected void EnqueueAddTriggerDescription(string schema, string tableName, string trName, string description)
        {
            // Trigger properties are attached under SCHEMA/TABLE/TRIGGER, so the owning table name
            // is required in addition to the trigger name.
            Enqueue("EXEC sp_addextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'TABLE', N'{2}', N'TRIGGER', N'{3}';".ToFormatInvariant(description, schema, tableName, trName));
        }

        /// <summary>
        /// Generates the command to update trigger description.
        /// </summary>
        /// <param name="tableName">Containing table name.</param>
        /// <param name="schema">Trigger schema.</param>
        /// <param name="trName">Name of the trigger.</param>
        /// <param name="description">The description.</param>
        protected void EnqueueUpdateTriggerDescription(string schema, string tableName, string trName, string description)
        {
            Enqueue("EXEC sp_updateextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'TABLE', N'{2}', N'TRIGGER', N'{3}';".ToFormatInvariant(description, schema, tableName, trName));
        }

        /// <summary>
        /// Generates the command to drop trigger description.
        /// </summary>
        /// <param name="tableName">Containing table name.</param>
        /// <param name="schema">Trigger schema.</param>
        /// <param name="trName">Name of the trigger.</param>
        protected void EnqueueDropTriggerDescription(string schema, string tableName, string trName)
        {
            Enqueue("EXEC sp_dropextendedproperty 'MS_Description', N'SCHEMA', N'{0}', N'TABLE', N'{1}', N'TRIGGER', N'{2}';".ToFormatInvariant(schema, tableName, trName));
        }
    }
}
