Imports GallaTor.Common
Imports My.Resources

Namespace GallaTor.Data.SqlServer

    ''' <summary>
    ''' Base-class for database updaters that manage creating and defining the database schema.
    ''' This class "knows" about the database version reading and writing.
    ''' </summary>
    Public MustInherit Class BaseSqlServerUpdater
        Inherits BaseUpdater

        ' -----------------------------------------------------------------------
        '{ Protected Variable Declarations
        ' -----------------------------------------------------------------------
        Protected ReadOnly Property DatabaseWorker() As SqlServerWorker
        '}

        ' -----------------------------------------------------------------------
        '{ Constructor and Destructor
        ' -----------------------------------------------------------------------
        Protected Sub New(ByVal dbWorker As SqlServerWorker, ByVal dbChecker As IDatabaseChecker, ByVal iOldVersion As Integer, ByVal iNewVersion As Integer)
            MyBase.New(dbChecker, iOldVersion, iNewVersion)

            ' MyBase.New has to come first in a VB constructor, so the base constructor has
            ' already run with its own arguments before this check.
            If dbWorker Is Nothing Then
                Throw New ArgumentNullException(NameOf(dbWorker))
            End If

            ' DatabaseWorker is read-only, so the worker set here stays the same for the updater's
            ' lifetime and is never null afterwards.
            Me._DatabaseWorker = dbWorker
        End Sub
        '}

        ' -----------------------------------------------------------------------
        '{ Protected Function Declarations
        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Adds the commands to update or insert the database version in the database.  Uses the 
        ''' IDatabaseWorker's standard version table.
        ''' </summary>
        Protected Overrides Sub AddVersionUpdateCommands()
            ' The clock is read once, so the date part and the time part of the stored value come
            ' from the same moment.
            Dim date_program As Date = Date.Now
            ' ToShortDateString and ToLongTimeString follow the current culture, so the stored
            ' text differs between machines even though the outer format is invariant. Don't read
            ' it back with a fixed pattern.
            Dim sequence_version_date As String = "{0} {1}".ToFormatInvariant(date_program.ToShortDateString, date_program.ToLongTimeString)

            ' Here we insert the database version number.  We can't update yet,
            ' because the first time we create the database, the version won't exist.

            ' We always add both version and date, because it is possible
            ' that one is set without the other being set (a rare situation, but possible)
            If Not Me.DatabaseWorker.DatabaseVersion.IsSet Then
                ' We are creating the version flag for the first time
                Me.Enqueue("EXEC sys.sp_addextendedproperty @name='{0}', @value='{1}';".ToFormatInvariant(Me.DatabaseWorker.DatabaseVersionPropertyName, Me.NewVersion))
                ' With only a name and a value, sp_addextendedproperty attaches the property to
                ' the database itself, not to a schema object. It raises an error if a property of
                ' that name already exists.
                Me.Enqueue("EXEC sys.sp_addextendedproperty @name='{0}', @value='{1}';".ToFormatInvariant(Me.DatabaseWorker.DatabaseUpdateDatePropertyName, sequence_version_date))
            Else
                ' We are updating the version flag
                Me.Enqueue("EXEC sys.sp_updateextendedproperty @name='{0}', @value='{1}';".ToFormatInvariant(Me.DatabaseWorker.DatabaseVersionPropertyName, Me.NewVersion))
                ' sp_updateextendedproperty raises an error if the property is missing, which is
                ' why the add branch is taken whenever the version is not yet set. The date
                ' property always follows the same branch as the version.
                Me.Enqueue("EXEC sys.sp_updateextendedproperty @name='{0}', @value='{1}';".ToFormatInvariant(Me.DatabaseWorker.DatabaseUpdateDatePropertyName, sequence_version_date))
            End If
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues the SQL commands with commented version and creator information
        ''' </summary>
        ''' <param name="sql">Command to enqueue.</param>
        Protected Sub EnqueueWithInfo(ByVal sql As String)
            ' The "--" comments out only the first line. The newline after the version puts the
            ' creator message and the statement on their own lines, so the statement still runs.
            ' With NewVersion 7, the first line reads "-- <version property name> = 7".
            Me.Enqueue("-- " & Me.DatabaseWorker.DatabaseVersionPropertyName & " = " & Me.NewVersion & Environment.NewLine & GallaTor_Data_SqlServer.BaseSqlServerUpdater_EnqueueWithInfo_CreatorMessage & Environment.NewLine & sql)
        End Sub
        '}

        ' -----------------------------------------------------------------------
        '{ Protected Helper Update Functions
        ' -----------------------------------------------------------------------
        Protected Sub EnqueueCreateColumn(ByVal tableSchema As String, ByVal tableName As String, ByVal columnName As String, ByVal dataType As String, ByVal bCheckExistence As Boolean)
            ' This shorthand always creates a nullable column, so no fill value is needed and an
            ' empty one is passed.
            Me.EnqueueCreateColumn(tableSchema, tableName, columnName, dataType, bCheckExistence, True, String.Empty)
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to create a column.
        ''' </summary>
        ''' <param name="tableSchema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="tableName">Table containing the column.</param>
        ''' <param name="columnName">Column to create.</param>
        ''' <param name="dataType">SQL database type for the column (e.g. varchar(100))</param>
        ''' <param name="bCheckExistence">If true, before creating the command will check that the column does not already exist.</param>
        ''' <param name="allowNull">If true, column will allow nulls.</param>
        ''' <remarks>If allowNull = false, this function will fill nulls with nullFillValue, and adjust constraints.</remarks>
        Protected Sub EnqueueCreateColumn(ByVal tableSchema As String, ByVal tableName As String, ByVal columnName As String, ByVal dataType As String, ByVal bCheckExistence As Boolean, ByVal allowNull As Boolean, ByVal nullFillValue As String)
            Dim sqlStatement As String

            If allowNull Then
                sqlStatement = "ALTER TABLE {0}.{1} ADD {2} {3} NULL;"
                If bCheckExistence Then
                    ' The check compares plain strings against INFORMATION_SCHEMA. tableSchema and
                    ' tableName must therefore be bare names: a bracketed "[dbo]" would not match
                    ' TABLE_SCHEMA even though the ALTER TABLE accepts it.
                    sqlStatement = "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA='{0}' AND TABLE_NAME='{1}' AND COLUMN_NAME='{2}') " & Environment.NewLine & "BEGIN" & Environment.NewLine & "  " & sqlStatement & Environment.NewLine & "END"
                End If

                Me.Enqueue(sqlStatement.ToFormatInvariant(tableSchema, tableName, columnName, dataType))
            Else
                ' Adding the column as NULL first lets it go onto a table that already has rows.
                ' Adding a NOT NULL column without a default fails on a non-empty table, so the
                ' NOT NULL step is done separately further down.
                sqlStatement = "ALTER TABLE {0}.{1} ADD {2} {3} NULL;"
                ' Only the ADD is inside the existence check. The UPDATE and ALTER COLUMN queued
                ' below run either way, so if the column already exists, its nulls are filled.
                If bCheckExistence Then
                    sqlStatement = "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA='{0}' AND TABLE_NAME='{1}' AND COLUMN_NAME='{2}') " & Environment.NewLine & "BEGIN" & Environment.NewLine & "  " & sqlStatement & Environment.NewLine & "END"
                End If

                Me.Enqueue(sqlStatement.ToFormatInvariant(tableSchema, tableName, columnName, dataType))
                ' Only null rows get the value, so an existing column keeps its data. nullFillValue
                ' goes into the statement as SQL text, so a string value must carry its own quotes,
                ' e.g. N'none', while a number is passed bare, e.g. 0.
                Me.Enqueue("UPDATE {0}.{1} SET {2}={3} WHERE {2} IS NULL;".ToFormatInvariant(tableSchema, tableName, columnName, nullFillValue))
                ' This has to run after the UPDATE, because the ALTER fails while any row is still
                ' null. dataType must repeat the type used in the ADD, or the column's type
                ' changes here as well.
                Me.Enqueue("ALTER TABLE {0}.{1} ALTER COLUMN {2} {3} NOT NULL;".ToFormatInvariant(tableSchema, tableName, columnName, dataType))
            End If
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a column.
        ''' </summary>
        ''' <param name="tableSchema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="tableName">Table containing the column.</param>
        ''' <param name="columnName">Column to drop.</param>
        ''' <param name="bCheckExistence">If true, before creating the command will check that the column does exist.</param>
        Protected Sub EnqueueDropColumn(ByVal tableSchema As String, ByVal tableName As String, ByVal columnName As String, ByVal bCheckExistence As Boolean)
            Dim sqlStatement As String

            ' DROP COLUMN fails while a default constraint, an index or a foreign key still uses
            ' the column, so those have to be dropped first.
            sqlStatement = "ALTER TABLE {0}.{1} DROP COLUMN {2};"
            If bCheckExistence Then
                sqlStatement = "IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA='{0}' AND TABLE_NAME='{1}' AND COLUMN_NAME='{2}') " & Environment.NewLine & "BEGIN" & Environment.NewLine & "  " & sqlStatement & Environment.NewLine & "END"
            End If

            Me.Enqueue(sqlStatement.ToFormatInvariant(tableSchema, tableName, columnName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a table.
        ''' </summary>
        ''' <param name="tableName">Table to drop.</param>
        ''' <param name="bCheckExistence">If true, before creating the command will check that the table does exist.</param>
        Protected Sub EnqueueDropTable(ByVal tableName As String, ByVal bCheckExistence As Boolean)
            Dim sqlStatement As String

            sqlStatement = "DROP TABLE {0};"
            If bCheckExistence Then
                ' OBJECT_ID accepts a schema-qualified name, and the same text is used in the
                ' DROP, e.g. dbo.Orders. IsUserTable keeps a view of that name from matching.
                sqlStatement = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsUserTable') = 1) " & sqlStatement
            End If

            Me.Enqueue(sqlStatement.ToFormatInvariant(tableName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to rename a table (including schema).
        ''' </summary>
        ''' <param name="fullOldTableName">Existing table name, including schema.</param>
        ''' <param name="newTableName">New table name <b>without</b> schema.</param>
        Protected Sub EnqueueRenameTable(ByVal fullOldTableName As String, ByVal newTableName As String)
            Dim sqlStatement As String

            sqlStatement = "EXEC sp_rename '{0}', '{1}', 'OBJECT';"
            ' sp_rename expects the new name without a schema. A schema in the second argument
            ' becomes part of the table's name, and the table stays in its old schema.
            Me.Enqueue(sqlStatement.ToFormatInvariant(fullOldTableName, newTableName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a column
        ''' </summary>
        ''' <param name="tableName">Table where the column currently exists.</param>
        ''' <param name="fieldName">Name of the column which may or may not exist.</param>
        ''' <remarks>This function does <b>not</b> check existence.</remarks>
        Protected Sub EnqueueDropField(ByVal tableName As String, ByVal fieldName As String)
            ' tableName may carry its schema. As with any DROP COLUMN, dependent constraints and
            ' indexes have to be dropped before this runs.
            Me.Enqueue("ALTER TABLE {0} DROP COLUMN {1};".ToFormatInvariant(tableName, fieldName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to truncate a table.
        ''' </summary>
        ''' <param name="tableName">Table to truncate.</param>
        ''' <remarks>
        ''' If the table does not exist, an exception will be thrown when the updater runs.
        ''' Check if the table exists before calling this function.
        ''' </remarks>
        Protected Sub EnqueueTruncateTable(ByVal tableName As String)
            ' TRUNCATE TABLE fails on any table referenced by a foreign key, even an empty one.
            ' Such a key has to be dropped first, or the rows removed with DELETE.
            Me.Enqueue("TRUNCATE TABLE {0};".ToFormatInvariant(tableName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to rename a column.
        ''' </summary>
        ''' <param name="fullOldFieldName">Existing full name of column to rename.</param>
        ''' <param name="newFieldName">New column name.</param>
        Protected Sub EnqueueRenameField(ByVal fullOldFieldName As String, ByVal newFieldName As String)
            ' fullOldFieldName is qualified down to the table, e.g. 'dbo.Orders.Total'.
            ' newFieldName is the bare column name, because a qualified one would become the
            ' literal new name.
            Me.Enqueue("EXEC sp_rename '{0}', '{1}', 'COLUMN';".ToFormatInvariant(fullOldFieldName, newFieldName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to copy data from one table to another.  The tables
        ''' <b>MUST</b> have the same layout, or data will become corrupted!
        ''' </summary>
        ''' <param name="srcTableName">Source table.</param>
        ''' <param name="destTableName">Destination table.</param>
        ''' <remarks>This function will create the destination table.</remarks>
        Protected Sub EnqueueInsertInto(ByVal srcTableName As String, ByVal destTableName As String)
            ' The placeholders are swapped in the string, so {1} is the destination. SELECT INTO
            ' creates the destination and fails if it already exists. It copies columns and rows
            ' but not primary keys, indexes or foreign keys, so those have to be added afterwards.
            Me.Enqueue("SELECT * INTO {1} FROM {0};".ToFormatInvariant(srcTableName, destTableName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop an existing index.
        ''' </summary>
        ''' <param name="tableName">Table where the index is located.</param>
        ''' <param name="indexName">Name of index.</param>
        ''' <param name="bCheckExistence">If true, before creating the command will check that the index does exist.</param>
        Protected Sub EnqueueDropIndex(ByVal tableName As String, ByVal indexName As String, ByVal bCheckExistence As Boolean)
            Dim sqlStatement As String

            ' WARNING: Renaming the table may not update the indexes, so a
            ' DROP INDEX command could fail with index not existing.
            sqlStatement = "DROP INDEX {0} ON {1};"
            If bCheckExistence Then
                ' sys.indexes is filtered by name only, so an index of that name on any table
                ' satisfies the check. The table is not part of the test.
                sqlStatement = "IF EXISTS (SELECT * FROM sys.indexes WHERE name='{0}') " & Environment.NewLine & "BEGIN" & Environment.NewLine & "  " & sqlStatement & Environment.NewLine & "END"
            End If

            ' The index name is placeholder {0} and the table is {1}, the reverse of this method's
            ' parameter order.
            Me.Enqueue(sqlStatement.ToFormatInvariant(indexName, tableName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a primary key.  This will drop the primary
        ''' key's underlying index.
        ''' </summary>
        ''' <param name="tableName">Table where the primary key is located.</param>
        ''' <param name="primaryKeyName">Name of primary key.</param>
        ''' <param name="bCheckExistence">If true, before creating the command will check that the primary key does exist.</param>
        Protected Sub EnqueueDropPrimaryKey(ByVal tableName As String, ByVal primaryKeyName As String, ByVal bCheckExistence As Boolean)
            Dim sqlStatement As String

            ' WARNING: Renaming the table may not update the indexes, so a
            ' DROP PRIMARY KEY command could fail with index not existing.
            sqlStatement = "ALTER TABLE {1} DROP CONSTRAINT {0};"
            If bCheckExistence Then
                ' The lookup filters by name and type only, so a primary key of that name on any
                ' table satisfies it.
                sqlStatement = "IF EXISTS (SELECT * FROM sys.objects WHERE name='{0}' AND type='PK') " & Environment.NewLine & "BEGIN" & Environment.NewLine & "  " & sqlStatement & Environment.NewLine & "END"
            End If

            ' The statement string uses {1} for the table and {0} for the key, which matches this
            ' argument order.
            Me.Enqueue(sqlStatement.ToFormatInvariant(primaryKeyName, tableName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to create a clustered primary key on one (or more)
        ''' fields.
        ''' </summary>
        ''' <param name="tableName">Table where the primary key is located.</param>
        ''' <param name="primaryKeyName">Name of primary key.</param>
        ''' <param name="fields">Fields composing the primary key.</param>
        ''' <param name="fileGroup">Filegroup on which to create the index.</param>
        ''' <remarks>
        ''' This command does not check existence.
        ''' </remarks>
        Protected Sub EnqueueCreatePrimaryKey(ByVal tableName As String, ByVal primaryKeyName As String, ByVal fields As String, ByVal fileGroup As String)
            ' fileGroup is wrapped in brackets here, so pass the bare name, e.g. PRIMARY. fields
            ' is a comma-separated column list inserted as is, e.g. "OrderId, LineNo". A table
            ' holds only one clustered index, so this fails if one is already there.
            Me.Enqueue("ALTER TABLE {0} ADD CONSTRAINT {1} PRIMARY KEY CLUSTERED ({2}) WITH (PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [{3}];".ToFormatInvariant(tableName, primaryKeyName, fields, fileGroup))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to create a unique nonclustered index.
        ''' </summary>
        ''' <param name="tableName">Table where the unique index is located.</param>
        ''' <param name="uniqueIndexName">Name of unique index.</param>
        ''' <param name="fields">Fields composing the unique index.</param>
        ''' <param name="fileGroup">Filegroup on which to create the index.</param>
        ''' <remarks>
        ''' This command does not check existence.
        ''' </remarks>
        Protected Sub EnqueueCreateUniqueIndex(ByVal tableName As String, ByVal uniqueIndexName As String, ByVal fields As String, ByVal fileGroup As String)
            ' Building the index fails if the current rows already hold duplicate value
            ' combinations across fields.
            Me.Enqueue("CREATE UNIQUE NONCLUSTERED INDEX {1} ON {0} ({2}) WITH (PAD_INDEX = OFF, DROP_EXISTING = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [{3}];".ToFormatInvariant(tableName, uniqueIndexName, fields, fileGroup))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to create a clustered index.
        ''' </summary>
        ''' <param name="tableName">Table where the clustered index is located.</param>
        ''' <param name="indexName">Name of clustered index.</param>
        ''' <param name="fields">Fields composing the clustered index.</param>
        ''' <param name="fileGroup">Filegroup on which to create the index.</param>
        ''' <remarks>
        ''' This command does not check existence.
        ''' </remarks>
        Protected Sub EnqueueCreateClusteredIndex(ByVal tableName As String, ByVal indexName As String, ByVal fields As String, ByVal fileGroup As String)
            ' A table holds only one clustered index, and a clustered primary key counts as one,
            ' so this fails if either is present.
            Me.Enqueue("CREATE CLUSTERED INDEX {1} ON {0} ({2}) WITH (PAD_INDEX = OFF, DROP_EXISTING = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [{3}];".ToFormatInvariant(tableName, indexName, fields, fileGroup))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to create a nonclustered index.
        ''' </summary>
        ''' <param name="tableName">Table where the index is located.</param>
        ''' <param name="indexName">Name of index.</param>
        ''' <param name="fields">Fields composing the index.</param>
        ''' <param name="fileGroup">Filegroup on which to create the index.</param>
        ''' <remarks>
        ''' This command does not check existence.
        ''' </remarks>
        Protected Sub EnqueueCreateIndex(ByVal tableName As String, ByVal indexName As String, ByVal fields As String, ByVal fileGroup As String)
            ' With DROP_EXISTING = OFF, an index of the same name on the table makes this fail
            ' instead of replacing it.
            Me.Enqueue("CREATE NONCLUSTERED INDEX {1} ON {0} ({2}) WITH (PAD_INDEX = OFF, DROP_EXISTING = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [{3}];".ToFormatInvariant(tableName, indexName, fields, fileGroup))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to create a foreign key.  This functionn does
        ''' <b>NOT</b> check existence, so it should only run immediately after
        ''' a table is created or renamed.
        ''' </summary>
        ''' <param name="tableName">Table where the foreign key currently exists.</param>
        ''' <param name="foreignKeyName">Name of foreign key to create.</param>
        ''' <param name="localFields">Fields on the local table composing the key.</param>
        ''' <param name="foreignTable">Name of foreign table (table containing the key that is being referenced). May be schema-qualified.</param>
        ''' <param name="foreignFields">Fields on the foreign table composing the key.</param>
        ''' <param name="onUpdateAction">What to do on update (e.g. NO ACTION, CASCADE, SET NULL).</param>
        ''' <param name="onDeleteAction">What to do on detele (e.g. NO ACTION, CASCADE, SET NULL).</param>
        ''' <remarks>
        ''' This is a <b>NOT</b> a safe command, as it will fail if the key is already present.
        ''' </remarks>
        Protected Sub EnqueueCreateForeignKey(ByVal tableName As String, ByVal foreignKeyName As String, ByVal localFields As String, ByVal foreignTable As String, ByVal foreignFields As String, ByVal onUpdateAction As String, ByVal onDeleteAction As String)
            ' The new constraint is checked against existing rows, so any row without a matching
            ' foreign row makes it fail. onUpdateAction and onDeleteAction are inserted as SQL
            ' keywords, e.g. CASCADE or NO ACTION, without quotes.
            Me.Enqueue("ALTER TABLE {0} ADD CONSTRAINT {1} FOREIGN KEY ({2}) REFERENCES {3} ({4}) ON UPDATE {5} ON DELETE {6};".ToFormatInvariant(tableName, foreignKeyName, localFields, foreignTable, foreignFields, onUpdateAction, onDeleteAction))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a foreign key.  This functionn does
        ''' <b>NOT</b> check existence, so it should only run immediately after
        ''' a table is created or renamed.
        ''' </summary>
        ''' <param name="tableName">Table where the foreign key currently exists.</param>
        ''' <param name="foreignKeyName">Name of foreign key.</param>
        ''' <remarks>
        ''' This is a <b>NOT</b> a safe command, as it will fail if the key is not present.
        ''' </remarks>
        Protected Sub EnqueueDropForeignKey(ByVal tableName As String, ByVal foreignKeyName As String)
            ' This fails if no constraint of that name exists on the table.
            Me.Enqueue("ALTER TABLE {0} DROP CONSTRAINT {1};".ToFormatInvariant(tableName, foreignKeyName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to add a table description.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="tableName">Table to which to add or update the description.</param>
        ''' <param name="description">Description text to add.</param>
        ''' <remarks>
        ''' If the table description already exists, this function will fail.
        ''' </remarks>
        Protected Sub EnqueueAddTableDescription(ByVal schema As String, ByVal tableName As String, ByVal description As String)
            ' The description goes into an N'...' literal, so any single quote in it must be
            ' doubled. MS_Description is the property name SQL Server tools read as an object's
            ' description. sp_addextendedproperty fails if the property already exists.
            Me.Enqueue("EXEC sp_addextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'TABLE', N'{2}';".ToFormatInvariant(description, schema, tableName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to update a table description.  
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="tableName">Table to which to add or update the description.</param>
        ''' <param name="description">Description text to update.</param>
        ''' <remarks>
        ''' If the table description is new, this function will fail; use <see cref="EnqueueAddTableDescription"/> instead.
        ''' </remarks>
        Protected Sub EnqueueUpdateTableDescription(ByVal schema As String, ByVal tableName As String, ByVal description As String)
            ' sp_updateextendedproperty fails if the table has no MS_Description yet.
            Me.Enqueue("EXEC sp_updateextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'TABLE', N'{2}';".ToFormatInvariant(description, schema, tableName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a table description.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="tableName">Table from which to remove the description.</param>
        Protected Sub EnqueueDropTableDescription(ByVal schema As String, ByVal tableName As String)
            ' sp_dropextendedproperty fails if no description is set on the table.
            Me.Enqueue("EXEC sp_dropextendedproperty 'MS_Description', N'SCHEMA', N'{0}', N'TABLE', N'{1}';".ToFormatInvariant(schema, tableName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to add a column description.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usuall dbo).</param>
        ''' <param name="tableName">Table to which to add or update the description.</param>
        ''' <param name="columnName">Column to which to add or update the description.</param>
        ''' <param name="description">Description text to add.</param>
        ''' <remarks>
        ''' If the column description already exists, this function will fail.
        ''' </remarks>
        Protected Sub EnqueueAddColumnDescription(ByVal schema As String, ByVal tableName As String, ByVal columnName As String, ByVal description As String)
            ' The column sits at level 2 under its table at level 1, so schema, table and column
            ' must all name the real objects.
            Me.Enqueue("EXEC sp_addextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'TABLE', N'{2}', N'COLUMN', N'{3}';".ToFormatInvariant(description, schema, tableName, columnName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to update a column description.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="tableName">Table to which to add or update the description.</param>
        ''' <param name="columnName">Column to which to add or update the description.</param>
        ''' <param name="description">Description text to update.</param>
        ''' <remarks>
        ''' If the column description is new, this function will fail; use <see cref="EnqueueAddColumnDescription"/> instead.
        ''' </remarks>
        Protected Sub EnqueueUpdateColumnDescription(ByVal schema As String, ByVal tableName As String, ByVal columnName As String, ByVal description As String)
            ' This fails if the column has no description yet.
            Me.Enqueue("EXEC sp_updateextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'TABLE', N'{2}', N'COLUMN', N'{3}';".ToFormatInvariant(description, schema, tableName, columnName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a column description.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="tableName">Table from which to remove the description.</param>
        ''' <param name="columnName">Column from which to remove the description.</param>
        Protected Sub EnqueueDropColumnDescription(ByVal schema As String, ByVal tableName As String, ByVal columnName As String)
            ' This fails if the column has no description to drop.
            Me.Enqueue("EXEC sp_dropextendedproperty 'MS_Description', N'SCHEMA', N'{0}', N'TABLE', N'{1}', N'COLUMN', N'{2}';".ToFormatInvariant(schema, tableName, columnName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a view.
        ''' </summary>
        ''' <param name="viewName">View to drop.</param>
        ''' <param name="bCheckExistence">If true, before creating the command will check that the view does exist.</param>
        Protected Sub EnqueueDropView(ByVal viewName As String, ByVal bCheckExistence As Boolean)
            Dim sqlStatement As String

            sqlStatement = "DROP VIEW {0};"
            If bCheckExistence Then
                ' OBJECTPROPERTY IsView limits the check to views, so a table of the same name
                ' does not trigger DROP VIEW. The IF governs only the single DROP that follows on
                ' the same line.
                sqlStatement = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsView') = 1) " & sqlStatement
            End If

            Me.Enqueue(sqlStatement.ToFormatInvariant(viewName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to add a view description.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="viewName">View to which to add or update the description.</param>
        ''' <param name="description">Description text to add.</param>
        ''' <remarks>
        ''' If the view description already exists, this function will fail.
        ''' </remarks>
        Protected Sub EnqueueAddViewDescription(ByVal schema As String, ByVal viewName As String, ByVal description As String)
            ' A view's description hangs under the schema at level 0 with VIEW at level 1, the
            ' same layout as a table's.
            Me.Enqueue("EXEC sp_addextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'VIEW', N'{2}';".ToFormatInvariant(description, schema, viewName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to update a view description.  
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="viewName">View to which to add or update the description.</param>
        ''' <param name="description">Description text to update.</param>
        ''' <remarks>
        ''' If the view description is new, this function will fail; use <see cref="EnqueueAddViewDescription"/> instead.
        ''' </remarks>
        Protected Sub EnqueueUpdateViewDescription(ByVal schema As String, ByVal viewName As String, ByVal description As String)
            Me.Enqueue("EXEC sp_updateextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'VIEW', N'{2}';".ToFormatInvariant(description, schema, viewName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a view description.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="viewName">View from which to remove the description.</param>
        Protected Sub EnqueueDropViewDescription(ByVal schema As String, ByVal viewName As String)
            Me.Enqueue("EXEC sp_dropextendedproperty 'MS_Description', N'SCHEMA', N'{0}', N'VIEW', N'{1}';".ToFormatInvariant(schema, viewName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a stored procedure.
        ''' </summary>
        ''' <param name="procName">Procedure to drop.</param>
        ''' <param name="bCheckExistence">If true, before creating the command will check that the procedure does exist.</param>
        Protected Sub EnqueueDropProcedure(ByVal procName As String, ByVal bCheckExistence As Boolean)
            Dim sqlStatement As String

            sqlStatement = "DROP PROCEDURE {0};"
            If bCheckExistence Then
                ' IsProcedure keeps a function or a table of the same name from matching the
                ' check.
                sqlStatement = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsProcedure') = 1) " & sqlStatement
            End If

            Me.Enqueue(sqlStatement.ToFormatInvariant(procName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to add a stored procedure description.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="procName">Stored procedure to which to add or update the description.</param>
        ''' <param name="description">Description text to add.</param>
        ''' <remarks>
        ''' If the procedure description already exists, this function will fail.
        ''' </remarks>
        Protected Sub EnqueueAddProcedureDescription(ByVal schema As String, ByVal procName As String, ByVal description As String)
            ' A procedure's description is a level-1 PROCEDURE property under the schema, and this
            ' fails if one is already set.
            Me.Enqueue("EXEC sp_addextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'PROCEDURE', N'{2}';".ToFormatInvariant(description, schema, procName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to update a stored procedure description.  
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="procName">Stored procedure to which to add or update the description.</param>
        ''' <param name="description">Description text to update.</param>
        ''' <remarks>
        ''' If the procedure description is new, this function will fail; use <see cref="EnqueueAddProcedureDescription"/> instead.
        ''' </remarks>
        Protected Sub EnqueueUpdateProcedureDescription(ByVal schema As String, ByVal procName As String, ByVal description As String)
            Me.Enqueue("EXEC sp_updateextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'PROCEDURE', N'{2}';".ToFormatInvariant(description, schema, procName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a stored procedure description.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="procName">Stored procedure from which to remove the description.</param>
        Protected Sub EnqueueDropProcedureDescription(ByVal schema As String, ByVal procName As String)
            Me.Enqueue("EXEC sp_dropextendedproperty 'MS_Description', N'SCHEMA', N'{0}', N'PROCEDURE', N'{1}';".ToFormatInvariant(schema, procName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a stored function.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="funcName">Function to drop.</param>
        ''' <param name="bCheckExistence">If true, before creating the command will check that the function does exist.</param>
        Protected Sub EnqueueDropFunction(ByVal schema As String, ByVal funcName As String, ByVal bCheckExistence As Boolean)
            Dim sqlStatement As String

            sqlStatement = "DROP FUNCTION {0}.{1};"
            If bCheckExistence Then
                ' The check uses the schema and the name separately, while the DROP joins them as
                ' {0}.{1}. Routine_Type = 'FUNCTION' keeps a procedure of the same name from
                ' matching.
                sqlStatement = "IF EXISTS (SELECT 1 FROM Information_schema.Routines WHERE Specific_schema = '{0}' " & " AND specific_name = '{1}'" & " AND Routine_Type = 'FUNCTION') " & sqlStatement
            End If

            Me.Enqueue(sqlStatement.ToFormatInvariant(schema, funcName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to add a stored function description.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="funcName">Stored function to which to add or update the description.</param>
        ''' <param name="description">Description text to add.</param>
        ''' <remarks>
        ''' If the function description already exists, this function will fail.
        ''' </remarks>
        Protected Sub EnqueueAddFunctionDescription(ByVal schema As String, ByVal funcName As String, ByVal description As String)
            ' A function's description is a level-1 FUNCTION property under the schema, and this
            ' fails if one is already set.
            Me.Enqueue("EXEC sp_addextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'FUNCTION', N'{2}';".ToFormatInvariant(description, schema, funcName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to update a stored function description.  
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="funcName">Stored function to which to add or update the description.</param>
        ''' <param name="description">Description text to update.</param>
        ''' <remarks>
        ''' If the function description is new, this function will fail; use <see cref="EnqueueAddFunctionDescription"/> instead.
        ''' </remarks>
        Protected Sub EnqueueUpdateFunctionDescription(ByVal schema As String, ByVal funcName As String, ByVal description As String)
            Me.Enqueue("EXEC sp_updateextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'FUNCTION', N'{2}';".ToFormatInvariant(description, schema, funcName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a stored function description.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="funcName">Stored function from which to remove the description.</param>
        Protected Sub EnqueueDropFunctionDescription(ByVal schema As String, ByVal funcName As String)
            Me.Enqueue("EXEC sp_dropextendedproperty 'MS_Description', N'SCHEMA', N'{0}', N'FUNCTION', N'{1}';".ToFormatInvariant(schema, funcName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a trigger.
        ''' </summary>
        ''' <param name="trName">Trigger to drop.</param>
        ''' <param name="bCheckExistence">If true, before creating the command will check that the trigger does exist.</param>
        Protected Sub EnqueueDropTrigger(ByVal trName As String, ByVal bCheckExistence As Boolean)
            Dim sqlStatement As String

            sqlStatement = "DROP TRIGGER {0};"
            If bCheckExistence Then
                ' IsTrigger limits the check to triggers. The name is looked up as given, without
                ' a table.
                sqlStatement = "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'{0}') AND OBJECTPROPERTY(id, N'IsTrigger') = 1) " & sqlStatement
            End If

            Me.Enqueue(sqlStatement.ToFormatInvariant(trName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to add a trigger description.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="tableName">Table from which to add the trigger.</param>
        ''' <param name="trName">Trigger to which to add or update the description.</param>
        ''' <param name="description">Description text to add.</param>
        ''' <remarks>
        ''' If the trigger description already exists, this function will fail.
        ''' </remarks>
        Protected Sub EnqueueAddTriggerDescription(ByVal schema As String, ByVal tableName As String, ByVal trName As String, ByVal description As String)
            ' Trigger descriptions sit under the owning table at level 1, so tableName must be the
            ' table the trigger belongs to.
            Me.Enqueue("EXEC sp_addextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'TABLE', N'{2}', N'TRIGGER', N'{3}';".ToFormatInvariant(description, schema, tableName, trName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to update a trigger description.  
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="tableName">Table from which to add and remove the trigger.</param>
        ''' <param name="trName">Trigger to which to add or update the description.</param>
        ''' <param name="description">Description text to update.</param>
        ''' <remarks>
        ''' If the trigger description is new, this function will fail; use <see cref="EnqueueAddTriggerDescription"/> instead.
        ''' </remarks>
        Protected Sub EnqueueUpdateTriggerDescription(ByVal schema As String, ByVal tableName As String, ByVal trName As String, ByVal description As String)
            ' This fails if the trigger has no description yet.
            Me.Enqueue("EXEC sp_updateextendedproperty 'MS_Description', N'{0}', N'SCHEMA', N'{1}', N'TABLE', N'{2}', N'TRIGGER', N'{3}';".ToFormatInvariant(description, schema, tableName, trName))
        End Sub

        ' -----------------------------------------------------------------------
        ''' <summary>
        ''' Enqueues a command to drop a trigger description.
        ''' </summary>
        ''' <param name="schema">Schema to which the table belongs (usually dbo).</param>
        ''' <param name="tableName">Table from which to remove the trigger.</param>
        ''' <param name="trName">Trigger from which to remove the description.</param>
        Protected Sub EnqueueDropTriggerDescription(ByVal schema As String, ByVal tableName As String, ByVal trName As String)
            Me.Enqueue("EXEC sp_dropextendedproperty 'MS_Description', N'SCHEMA', N'{0}', N'TABLE', N'{1}', N'TRIGGER', N'{2}';".ToFormatInvariant(schema, tableName, trName))
        End Sub
        '}

    End Class

End Namespace
