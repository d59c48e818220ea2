' Builds T-SQL schema-migration statements for an Azure SQL Server database and queues each one
' through the inherited Enqueue, so a subclass describes one version step by calling these
' helpers. The constructor stores the database worker, which supplies the property names and
' current version state that several helpers read. AddVersionUpdateCommands queues the statements
' that record the new version and update time in dbo.DB_PROPERTIES. Every other helper fills a
' fixed SQL template with ToFormatInvariant and queues the result. Several helpers can wrap their
' statement in an existence test, so it can run against a schema that already has or lacks the
' object.
Imports System.Data.SqlClient

Imports GallaTor.UI.Core
Imports GallaTor.Common
Imports os = My.Resources.GallaTor_Data_SqlServerAzure


Namespace GallaTor.Data.SqlServerAzure
Public MustInherit Class BaseSqlServerAzureUpdater

    Inherits BaseUpdater


    'Standard constructor
    Protected Sub New(ByVal dbWorker As SqlServerAzureWorker, ByVal dbChecker As IDatabaseChecker, ByVal iOldVersion As Integer, ByVal iNewVersion As Integer)

        ' The base constructor runs before dbWorker is checked, so a null worker is rejected only
        ' after the base has taken the checker and version numbers.
        MyBase.New(dbChecker, iOldVersion, iNewVersion)

        If dbWorker Is Nothing Then Throw New ArgumentNullException("dbWorker")

        Me._DatabaseWorker = dbWorker

    End Sub


#Region "PROPRIETES"

    'PROPRIETE DatabaseWorker.
    Private _DatabaseWorker As SqlServerAzureWorker
    ''' <summary>
    ''' Assigned only in the constructor and never Nothing afterwards, so subclasses can use it
    ''' without a null check.
    ''' </summary>
    Protected ReadOnly Property DatabaseWorker As SqlServerAzureWorker
        Get
            Return _DatabaseWorker
        End Get
    End Property

#End Region 'PROPRIETES


#Region "MODIFICATION DU NUMERO DE VERSION"

    ''' <summary>
    ''' Fill the versionning queue
    ''' </summary>
    Protected Overrides Sub AddVersionUpdateCommands()

        ' One timestamp is taken so that both queued statements record the same update moment.
        Dim dUpdateDate As DateTime = DateTime.Now
        Dim sUpdateDate As String = "{0} {1}".ToFormatInvariant(dUpdateDate.ToShortDateString, dUpdateDate.ToLongTimeString)

        ' With no stored version, the two property rows do not exist yet and must be inserted;
        ' otherwise the existing rows are overwritten.
        If Not Me.DatabaseWorker.DatabaseVersion.IsSet Then
            Me.Enqueue("INSERT dbo.DB_PROPERTIES (PropName, Value) VALUES ('{0}', '{1}');".ToFormatInvariant(DatabaseWorker.DatabaseVersionPropertyName, Me.NewVersion))
            Me.Enqueue("INSERT dbo.DB_PROPERTIES (PropName, Value) VALUES ('{0}', '{1}');".ToFormatInvariant(DatabaseWorker.DatabaseUpdateDatePropertyName, sUpdateDate))
        Else
            ' Here {1} is the value and {0} the property name, the reverse of their order in the
            ' SQL text.
            Me.Enqueue("UPDATE dbo.DB_PROPERTIES SET Value='{1}' WHERE PropName='{0}';".ToFormatInvariant(DatabaseWorker.DatabaseVersionPropertyName, Me.NewVersion))
            Me.Enqueue("UPDATE dbo.DB_PROPERTIES SET Value='{1}' WHERE PropName='{0}';".ToFormatInvariant(DatabaseWorker.DatabaseUpdateDatePropertyName, sUpdateDate))
        End If

    End Sub

#End Region 'MODIFICATION DU NUMERO DE VERSION


#Region "QUEUE METTHODS"

    'To queue with version number information
    Protected Sub EnqueueWithInfo(ByVal sql As String)
        ' Prefixes the SQL with a comment line naming the version, for example "-- <version
        ' property name> = 12" when NewVersion is 12, then a creator message from the resources,
        ' then the statement itself.
        Me.Enqueue("-- " + Me.DatabaseWorker.DatabaseVersionPropertyName + " = " + CStr(Me.NewVersion) + Environment.NewLine + os.BaseSqlServerAzureUpdater_EnqueueWithInfo_CreatorMessage + Environment.NewLine + sql)
    End Sub


    'Add field with additional rules
    Protected Sub EnqueueCreateColumn(ByVal tableSchema As String, ByVal tableName As String, ByVal columnName As String, ByVal dataType As String, ByVal bCheckExistence As Boolean)
        ' Shorthand for a nullable column; nullFillValue is passed empty because the nullable
        ' branch never uses it.
        EnqueueCreateColumn(tableSchema, tableName, columnName, dataType, bCheckExistence, True, String.Empty)
    End Sub
    ''' <summary>
    ''' A NOT NULL column is built in three queued steps: add it as nullable, fill its nulls, then
    ''' tighten it. For example ("dbo", "ORDERS", "Qty", "int", True, False, "0") queues a guarded
    ''' ADD Qty int NULL, then UPDATE dbo.ORDERS SET Qty=0 WHERE Qty IS NULL, then ALTER COLUMN Qty
    ''' int NOT NULL.
    ''' </summary>
    Protected Sub EnqueueCreateColumn(ByVal tableSchema As String, ByVal tableName As String, ByVal columnName As String, ByVal dataType As String, ByVal bCheckExistence As Boolean, ByVal allowNull As Boolean, ByVal nullFillValue As String)

        Dim sql As String

        'Column authorizing NULL
        If allowNull Then

            sql = "ALTER TABLE {0}.{1} ADD {2} {3} NULL;"
            If bCheckExistence Then
                ' The INFORMATION_SCHEMA test skips the ADD when the column already exists, so the
                ' step can be rerun.
                sql = "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA='{0}' AND TABLE_NAME='{1}' AND COLUMN_NAME='{2}') " + Environment.NewLine + _
                    "BEGIN" + Environment.NewLine + _
                    "  " + sql + Environment.NewLine + _
                    "END"
            End If

            Me.Enqueue(sql.ToFormatInvariant(tableSchema, tableName, columnName, dataType))

        Else
            ' The column starts as nullable even in this branch, because adding it as NOT NULL
            ' without a default would fail on a table that already has rows.
            sql = "ALTER TABLE {0}.{1} ADD {2} {3} NULL;"
            If bCheckExistence Then
                sql = "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA='{0}' AND TABLE_NAME='{1}' AND COLUMN_NAME='{2}') " + Environment.NewLine + _
                    "BEGIN" + Environment.NewLine + _
                    "  " + sql + Environment.NewLine + _
                    "END"
            End If
            Me.Enqueue(sql.ToFormatInvariant(tableSchema, tableName, columnName, dataType))

            ' Only null rows get nullFillValue, so a column that already existed keeps its values.
            Me.Enqueue("UPDATE {0}.{1} SET {2}={3} WHERE {2} IS NULL;".ToFormatInvariant(tableSchema, tableName, columnName, nullFillValue))

            ' Succeeds only when the preceding UPDATE has left no NULL in the column, so
            ' nullFillValue must be a valid SQL literal or expression of dataType.
            Me.Enqueue("ALTER TABLE {0}.{1} ALTER COLUMN {2} {3} NOT NULL;".ToFormatInvariant(tableSchema, tableName, columnName, dataType))

        End If

    End Sub

    'DROP COLUMN
    Protected Sub EnqueueDropColumn(ByVal tableSchema As String, ByVal tableName As String, ByVal columnName As String, ByVal bCheckExistence As Boolean)

        Dim sql As String = "ALTER TABLE {0}.{1} DROP COLUMN {2};"
        If bCheckExistence Then
            ' With the guard, the drop is skipped when the column is absent instead of failing.
            sql = "IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA='{0}' AND TABLE_NAME='{1}' AND COLUMN_NAME='{2}') " + Environment.NewLine + _
                "BEGIN" + Environment.NewLine + _
                "  " + sql + Environment.NewLine + _
                "END"
        End If

        Me.Enqueue(sql.ToFormatInvariant(tableSchema, tableName, columnName))

    End Sub


    'DROP TABLE
    Protected Sub EnqueueDropTable(ByVal tableName As String, ByVal bCheckExistence As Boolean)

        Dim sql As String = "DROP TABLE {0};"
        If bCheckExistence Then
            ' The test is prepended as a single-statement IF without BEGIN/END, which is enough
            ' because it guards only the one DROP.
            sql = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsUserTable') = 1) " + sql
        End If
        Me.Enqueue(sql.ToFormatInvariant(tableName))

    End Sub

    'RENAME TABLE
    Protected Sub EnqueueRenameTable(ByVal fullOldTableName As String, ByVal newTableName As String)

        ' sp_rename takes the old name qualified, such as 'dbo.OLD_T', but the new name bare, such
        ' as 'NEW_T'.
        Dim sql As String = "EXEC sp_rename '{0}', '{1}', 'OBJECT';"
        Me.Enqueue(sql.ToFormatInvariant(fullOldTableName, newTableName))

    End Sub

    'DROP COLUMN
    Protected Sub EnqueueDropField(ByVal tableName As String, ByVal fieldName As String)

        Me.Enqueue("ALTER TABLE {0} DROP COLUMN {1};".ToFormatInvariant(tableName, fieldName))

    End Sub

    'TRUNCATE TABLE
    Protected Sub EnqueueTruncateTable(ByVal tableName As String)

        Me.Enqueue("TRUNCATE TABLE {0};".ToFormatInvariant(tableName))

    End Sub

    'RENAME COLUMN
    Protected Sub EnqueueRenameField(ByVal fullOldFieldName As String, ByVal newFieldName As String)

        ' The old name must include table and column, for example 'dbo.T.OldCol', while
        ' newFieldName is just 'NewCol'.
        Me.Enqueue("EXEC sp_rename '{0}', '{1}', 'COLUMN';".ToFormatInvariant(fullOldFieldName, newFieldName))

    End Sub

    'COPY DATA INTO A NEW TABLE
    Protected Sub EnqueueInsertInto(ByVal srcTableName As String, ByVal destTableName As String)

        ' SELECT INTO creates destTableName, so that table must not exist yet; note that {1} is
        ' the destination and {0} the source.
        Me.Enqueue("SELECT * INTO {1} FROM {0};".ToFormatInvariant(srcTableName, destTableName))

    End Sub

    'DROP INDEX
    Protected Sub EnqueueDropIndex(ByVal tableName As String, ByVal indexName As String, ByVal bCheckExistence As Boolean)

        Dim sql As String = "DROP INDEX {0} ON {1};"
        If bCheckExistence Then
            sql = "IF EXISTS (SELECT * FROM sys.indexes WHERE name='{0}') " + Environment.NewLine + _
                "BEGIN" + Environment.NewLine + _
                "  " + sql + Environment.NewLine + _
                "END"
        End If
        ' Arguments are passed as index then table to match {0} and {1}; ("dbo.T", "IX_A", False)
        ' gives "DROP INDEX IX_A ON dbo.T;".
        Me.Enqueue(sql.ToFormatInvariant(indexName, tableName))

    End Sub


    'Drop primary key
    Protected Sub EnqueueDropPrimaryKey(ByVal tableName As String, ByVal primaryKeyName As String, ByVal bCheckExistence As Boolean)

        Dim sql As String = "ALTER TABLE {1} DROP CONSTRAINT {0};"
        If bCheckExistence Then
            sql = "IF EXISTS (SELECT * FROM sys.objects WHERE name='{0}' AND type='PK') " + Environment.NewLine + _
                "BEGIN" + Environment.NewLine + _
                "  " + sql + Environment.NewLine + _
                "END"
        End If
        ' Key name fills {0} and table fills {1}, matching the template above.
        Me.Enqueue(sql.ToFormatInvariant(primaryKeyName, tableName))

    End Sub

    'Create primary key
    Protected Sub EnqueueCreatePrimaryKey(ByVal tableName As String, ByVal primaryKeyName As String, ByVal fields As String)
        ' fields is inserted verbatim, so a composite key is given as one comma-separated string
        ' such as "Id, Line".
        Me.Enqueue("ALTER TABLE {0} ADD CONSTRAINT {1} PRIMARY KEY ({2});".ToFormatInvariant(tableName, primaryKeyName, fields))
    End Sub

    'Create unique index
    Protected Sub EnqueueCreateUniqueIndex(ByVal tableName As String, ByVal uniqueIndexName As String, ByVal fields As String)
        Me.Enqueue("CREATE UNIQUE NONCLUSTERED INDEX {1} ON {0} ({2});".ToFormatInvariant(tableName, uniqueIndexName, fields))
    End Sub

    'Create cluster index
    Protected Sub EnqueueCreateClusteredIndex(ByVal tableName As String, ByVal indexName As String, ByVal fields As String)
        Me.Enqueue("CREATE CLUSTERED INDEX {1} ON {0} ({2});".ToFormatInvariant(tableName, indexName, fields))
    End Sub

    'Create index
    Protected Sub EnqueueCreateIndex(ByVal tableName As String, ByVal indexName As String, ByVal fields As String)
        Me.Enqueue("CREATE NONCLUSTERED INDEX {1} ON {0} ({2});".ToFormatInvariant(tableName, indexName, fields))
    End Sub

    'Create foreign key
    Protected Sub EnqueueCreateForeignKey(ByVal tableName As String, ByVal foreignKeyName As String, ByVal localFields As String, ByVal foreignTable As String, ByVal foreignFields As String, ByVal onUpdateAction As String, ByVal onDeleteAction As String)
        ' onUpdateAction and onDeleteAction are inserted verbatim into the template, so they must
        ' be T-SQL referential actions such as CASCADE or NO ACTION.
        Me.Enqueue("ALTER TABLE {0} ADD CONSTRAINT {1} FOREIGN KEY ({2}) REFERENCES {3} ({4}) ON UPDATE {5} ON DELETE {6};".ToFormatInvariant(tableName, foreignKeyName, localFields, foreignTable, foreignFields, onUpdateAction, onDeleteAction))
    End Sub

    'Drop foreign key
    Protected Sub EnqueueDropForeignKey(ByVal tableName As String, ByVal foreignKeyName As String)
        Me.Enqueue("ALTER TABLE {0} DROP CONSTRAINT {1};".ToFormatInvariant(tableName, foreignKeyName))
    End Sub

    'DROP VIEW
    Protected Sub EnqueueDropView(ByVal viewName As String, ByVal bCheckExistence As Boolean)

        Dim sql As String = "DROP VIEW {0};"
        If bCheckExistence Then
            ' Like the table guard, this is a single-statement IF that also checks that the object
            ' is a view.
            sql = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsView') = 1) " + sql
        End If
        Me.Enqueue(sql.ToFormatInvariant(viewName))

    End Sub


    'DROP PROCEDURE
    Protected Sub EnqueueDropProcedure(ByVal procName As String, ByVal bCheckExistence As Boolean)

        Dim sql As String = "DROP PROCEDURE {0};"
        If bCheckExistence Then
            ' The IsProcedure check keeps the guard from matching a different kind of object with
            ' the same name.
            sql = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsProcedure') = 1) " + sql
        End If
        Me.Enqueue(sql.ToFormatInvariant(procName))

    End Sub

#End Region 'QUEUE METTHODS

End Class 'BaseSqlServerAzureUpdater
End Namespace
