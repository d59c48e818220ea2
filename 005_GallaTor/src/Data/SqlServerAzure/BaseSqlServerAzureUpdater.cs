using System.Web;
using GallaTor.Extensions;
using GallaTor.UI.Core;
using System;

namespace GallaTor.Data.SqlServerAzure
{
  /// <summary>
  /// This class is used to encapsulate an enhanced mecanism to create
  /// flexible updater for Microsoft SQl Server database using permanente storage
  /// </summary>
  public abstract class BaseSqlServerAzureUpdater : BaseUpdater
  {
    #region Construtors
    /// <summary>
    /// Initialize a new instance of the <see cref="BaseSqlServerAzureUpdater"/> class.
    /// </summary>
    /// <param name="iOldVersion">The old database schema version
    /// <para/>Expected to be 'relativeMinimumVersion' &lt;= 'dbSchemaVersion' &lt;= 'iOldVersion' &lt; 'iNewVersion' where :
    /// <para/> - 'relativeMinimumVersion' = value defined in User Interface model (tblReference).ModelPathName for BDLE Reference
    /// <para/> - 'dbSchemaVersion' = actual database schema installed in the database
    /// </param>
    /// <param name="iNewVersion">The new database schema version
    /// <para/>Expected to be 'relativeMinimumVersion' &lt; 'iNewVersion'
    /// </param>
    /// <exception cref="ArgumentNullException">if <paramref name="dbWorker"/> is <c>null</c>.</exception>
    protected BaseSqlServerAzureUpdater(SqlServerAzureWorker dbWorker, IDatabaseChecker dbChecker, int iOldVersion, int iNewVersion)
      : base(dbChecker, iOldVersion, iNewVersion)
    {
      if (dbWorker == null)
      {
        throw new ArgumentNullException(nameof(dbWorker));
      }

      DatabaseWorker = dbWorker;
    }
    #endregion


    protected SqlServerAzureWorker DatabaseWorker { get; private set; }

    /// <summary>
    /// Records the new schema version and the update date. When no version is recorded yet, both
    /// properties are inserted. Otherwise the existing rows are overwritten in place.
    /// </summary>
    protected override void AddVersionUpdateCommands()
    {
      DateTime now = DateTime.Now;

      // The date and time parts follow the current culture. ToFormatInvariant only governs the
      // outer "{0} {1}" pattern.
      string strNow = "{0} {1}".ToFormatInvariant(now.ToShortDateString(), now.ToLongTimeString());
      
      if (!DatabaseWorker.DatabaseVersion.IsSet)
      {
        // first time upgrade - set the database version
        Enqueue("INSERT dbo.DB_PROPERTIES (PropName, Value) VALUES ('{0}', '{1}');".ToFormatInvariant(DatabaseWorker.DatabaseVersionPropertyName, NewVersion));
        Enqueue("INSERT dbo.DB_PROPERTIES (PropName, Value) VALUES ('{0}', '{1}');".ToFormatInvariant(DatabaseWorker.DatabaseUpdateDatePropertyName, strNow));
      }
      else
      {
        // upgrade version - update the version number
        Enqueue("UPDATE dbo.DB_PROPERTIES SET Value='{1}' WHERE PropName='{0}';".ToFormatInvariant(DatabaseWorker.DatabaseVersionPropertyName, NewVersion));
        // In the UPDATE pattern the placeholders are swapped: {1} is the value and {0} is the
        // property name.
        Enqueue("UPDATE dbo.DB_PROPERTIES SET Value='{1}' WHERE PropName='{0}';".ToFormatInvariant(DatabaseWorker.DatabaseUpdateDatePropertyName, strNow));
      }
    }

    /// <summary>
    /// Prefixes the statement with a header naming the version property and the new version, then
    /// the resource message, then the SQL, each on its own line. With NewVersion 12, the first line
    /// reads "-- &lt;property name&gt; = 12".
    /// </summary>
    protected void EnqueueWithInfo(string sql)
    {
      Enqueue("-- {0} = {1}{3}{2}{3}{4}".ToFormatInvariant(DatabaseWorker.DatabaseVersionPropertyName, NewVersion, CB_Data_SqlServerAzure.BaseSqlServerAzureUpdater_EnqueueWithInfo_CreatorMessage, Environment.NewLine, sql));
    }

    #region Enqueue Primitives Defintion
    /// <summary>
    /// Adds a nullable column. The fill value is never used on this path.
    /// </summary>
    protected void EnqueueCreateColumn(string tableSchema, string tableName, string columnName, string dataType, bool bCheckExistence)
    {
      EnqueueCreateColumn(tableSchema, tableName, columnName, dataType, bCheckExistence, true, string.Empty);
    }

    /// <summary>
    /// Every argument goes into the SQL text as is. nullFillValue is not quoted, so a text default
    /// must carry its own quotes: "''" fills an empty string, "0" fills a number.
    /// </summary>
    protected void EnqueueCreateColumn(string tableSchema, string tableName, string columnName, string dataType, bool bCheckExistence, bool allowNull, string nullFillValue)
    {
      string strFormat;

      if (allowNull)
      {
        strFormat = "ALTER TABLE {0}.{1} ADD {2} {3} NULL;";
        // The existence check wraps the ADD in IF NOT EXISTS on INFORMATION_SCHEMA.COLUMNS, so a
        // repeated run skips a column that is already there.
        if (bCheckExistence)
        {
          strFormat = "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA='{0}' AND TABLE_NAME='{1}' AND COLUMN_NAME='{2}') " + Environment.NewLine +
                      "BEGIN" + Environment.NewLine +
                      "  " + strFormat + Environment.NewLine +
                      "END";
        }
        Enqueue(strFormat.ToFormatInvariant(tableSchema, tableName, columnName, dataType));
      }
      else
      {
        // This is the more complex type because the data type cannot be `not null`
        // because then existing column will be a problem if the new column
        // is `not null` and a row already exists in the table
        // Here we are adding the column and update then its value to a default like `''`
        // (the seventh parameter) and then alter the column to `not null`
        strFormat = "ALTER TABLE {0}.{1} ADD {2} {3} NULL;";
        if (bCheckExistence)
        {
          // The existence check guards only the ADD. The UPDATE and the NOT NULL alter below are
          // always queued and always run.
          strFormat = "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA='{0}' AND TABLE_NAME='{1}' AND COLUMN_NAME='{2}') " + Environment.NewLine +
                      "BEGIN" + Environment.NewLine +
                      "  " + strFormat + Environment.NewLine +
                      "END";
        }
        // Create a temporary `null` value for the newly created column
        Enqueue(strFormat.ToFormatInvariant(tableSchema, tableName, columnName, dataType));
        // Update the new column of the existing rows to the default new value
        Enqueue("UPDATE {0}.{1} SET {2}={3} WHERE {2} IS NULL;".ToFormatInvariant(tableSchema, tableName, columnName, nullFillValue));
        // Update the new column value type to the target type
        Enqueue("ALTER TABLE {0}.{1} ALTER COLUMN {2} {3} NOT NULL;".ToFormatInvariant(tableSchema, tableName, columnName, dataType));
      }
    }

    /// <summary>
    /// Takes schema and table separately for the INFORMATION_SCHEMA lookup. EnqueueDropField takes
    /// one table name and has no guard.
    /// </summary>
    protected void EnqueueDropColumn(string tableSchema, string tableName, string columnName, bool bCheckExistence)
    {
      string strFormat = "ALTER TABLE {0}.{1} DROP COLUMN {2};";
      if (bCheckExistence)
      {
        strFormat = "IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA='{0}' AND TABLE_NAME='{1}' AND COLUMN_NAME='{2}') " + Environment.NewLine +
                    "BEGIN" + Environment.NewLine +
                    "  " + strFormat + Environment.NewLine +
                    "END";
      }
      Enqueue(strFormat.ToFormatInvariant(tableSchema, tableName, columnName));
    }

    /// <summary>
    /// tableName goes both into OBJECT_ID and into DROP TABLE, so it should be schema-qualified,
    /// for example "dbo.Orders". The guard passes only for user tables.
    /// </summary>
    protected void EnqueueDropTable(string tableName, bool bCheckExistence)
    {
      string strFormat = "DROP TABLE {0};";
      if (bCheckExistence)
      {
        // No BEGIN/END is needed here, because the IF governs the single DROP statement that
        // follows it.
        strFormat = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsUserTable') = 1) " + strFormat;
      }
      Enqueue(strFormat.ToFormatInvariant(tableName));
    }

    /// <summary>
    /// The old name is schema-qualified, for example "dbo.Old", but the new name must be bare.
    /// sp_rename takes a qualified new name literally as the name.
    /// </summary>
    protected void EnqueueRenameTable(string fullOldTableName, string newTableName)
    {
      Enqueue("EXEC sp_rename '{0}', '{1}', 'OBJECT';".ToFormatInvariant(fullOldTableName, newTableName));
    }

    protected void EnqueueDropField(string tableName, string fieldName)
    {
      Enqueue("ALTER TABLE {0} DROP COLUMN {1};".ToFormatInvariant(tableName, fieldName));
    }

    protected void EnqueueTruncateTable(string tableName)
    {
      Enqueue("TRUNCATE TABLE {0};".ToFormatInvariant(tableName));
    }

    /// <summary>
    /// The old name is "schema.table.column". The new name is the bare column name.
    /// </summary>
    protected void EnqueueRenameField(string fullOldFieldName, string newFieldName)
    {
      Enqueue("EXEC sp_rename '{0}', '{1}', 'COLUMN';".ToFormatInvariant(fullOldFieldName, newFieldName));
    }

    /// <summary>
    /// The source comes first, but it fills {0} after the destination in the text. SELECT INTO
    /// creates destTableName and fails if that table already exists.
    /// </summary>
    protected void EnqueueInsertInto(string srcTableName, string destTableName)
    {
      Enqueue("SELECT * INTO {1} FROM {0};".ToFormatInvariant(srcTableName, destTableName));
    }

    /// <summary>
    /// The guard matches on the index name only. The arguments fill the pattern reversed: {0} is
    /// the index and {1} is the table.
    /// </summary>
    protected void EnqueueDropIndex(string tableName, string indexName, bool bCheckExistence)
    {
      string strFormat = "DROP INDEX {0} ON {1};";
      if (bCheckExistence)
      {
        strFormat = "IF EXISTS (SELECT * FROM sys.indexes WHERE name='{0}') " + Environment.NewLine +
                    "BEGIN" + Environment.NewLine +
                    "  " + strFormat + Environment.NewLine +
                    "END";
      }
      Enqueue(strFormat.ToFormatInvariant(indexName, tableName));
    }

    /// <summary>
    /// The guard matches the constraint name with type 'PK'. {0} is the key name and {1} is the
    /// table.
    /// </summary>
    protected void EnqueueDropPrimaryKey(string tableName, string primaryKeyName, bool bCheckExistence)
    {
      string strFormat = "ALTER TABLE {1} DROP CONSTRAINT {0};";
      if (bCheckExistence)
      {
        strFormat = "IF EXISTS (SELECT * FROM sys.objects WHERE name='{0}' AND type='PK') " + Environment.NewLine +
                    "BEGIN" + Environment.NewLine +
                    "  " + strFormat + Environment.NewLine +
                    "END";
      }
      Enqueue(strFormat.ToFormatInvariant(primaryKeyName, tableName));
    }

    /// <summary>
    /// fields is a comma-separated column list, for example "Id, Code".
    /// </summary>
    protected void EnqueueCreatePrimaryKey(string tableName, string primaryKeyName, string fields)
    {
      Enqueue("ALTER TABLE {0} ADD CONSTRAINT {1} PRIMARY KEY ({2});".ToFormatInvariant(tableName, primaryKeyName, fields));
    }

    protected void EnqueueCreateUniqueIndex(string tableName, string uniqueIndexName, string fields)
    {
      Enqueue("CREATE UNIQUE NONCLUSTERED INDEX {1} ON {0} ({2});".ToFormatInvariant(tableName, uniqueIndexName, fields));
    }

    protected void EnqueueCreateClusteredIndex(string tableName, string indexName, string fields)
    {
      Enqueue("CREATE CLUSTERED INDEX {1} ON {0} ({2});".ToFormatInvariant(tableName, indexName, fields));
    }

    protected void EnqueueCreateIndex(string tableName, string indexName, string fields)
    {
      Enqueue("CREATE NONCLUSTERED INDEX {1} ON {0} ({2});".ToFormatInvariant(tableName, indexName, fields));
    }

    /// <summary>
    /// The update and delete actions are inserted as is, for example "NO ACTION" or "CASCADE". Both
    /// clauses are always emitted, so neither action may be empty.
    /// </summary>
    protected void EnqueueCreateForeignKey(string tableName, string foreignKeyName, string localFields, string foreignTable, string foreignFields, string onUpdateAction, string onDeleteAction)
    {
      Enqueue("ALTER TABLE {0} ADD CONSTRAINT {1} FOREIGN KEY ({2}) REFERENCES {3} ({4}) ON UPDATE {5} ON DELETE {6};".ToFormatInvariant(tableName, foreignKeyName, localFields, foreignTable, foreignFields, onUpdateAction, onDeleteAction));
    }

    /// <summary>
    /// No existence guard, so the statement fails if the constraint is absent.
    /// </summary>
    protected void EnqueueDropForeignKey(string tableName, string foreignKeyName)
    {
      Enqueue("ALTER TABLE {0} DROP CONSTRAINT {1};".ToFormatInvariant(tableName, foreignKeyName));
    }

    protected void EnqueueDropView(string viewName, bool bCheckExistence)
    {
      string strFormat = "DROP VIEW {0};";
      if (bCheckExistence)
      {
        strFormat = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsView') = 1) " + strFormat;
      }
      Enqueue(strFormat.ToFormatInvariant(viewName));
    }

    protected void EnqueueDropProcedure(string procName, bool bCheckExistence)
    {
      string strFormat = "DROP PROCEDURE {0};";
      if (bCheckExistence)
      {
        // Same guard pattern as EnqueueDropTable, limited to procedures.
        strFormat = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsProcedure') = 1) " + strFormat;
      }
      Enqueue(strFormat.ToFormatInvariant(procName));
    }
    #endregion
  }
}
