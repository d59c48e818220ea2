' Fills the inherited SqlCheckCommands queue with ALTER scripts for the SQL Server modules found
' in the current database, and reports module checks as supported. FillSqlCheckCommands reads
' every module definition from the catalog views and turns the CREATE header of procedures, views
' and scalar functions into ALTER. Each result goes through FilterSqlCheckCommands before it is
' enqueued. Schema-bound views and functions, and all other module types, yield no command. A
' definition whose header does not spell the object as schema.name yields a warning instead.
Imports GallaTor.Common
Imports GallaTor.UI.Core

Namespace GallaTor.Data.SqlServer

    Public MustInherit Class BaseSqlServerUpgrader(Of TWorker As {SqlServerWorker}, TUpdater As {BaseSqlServerUpdater})
        Inherits BaseDatabaseUpgrader(Of TWorker, TUpdater)

        Protected Sub New(db As TWorker, dbChecker As IDatabaseChecker, defaultTimeOut As Integer)
            MyBase.New(db, dbChecker, defaultTimeOut)
        End Sub

        ''' <summary>
        ''' Always True for SQL Server; the commands themselves come from FillSqlCheckCommands.
        ''' </summary>
        Public Overrides Function InternalSupportsModuleCheck() As Boolean
            Return True
        End Function

        Protected Overrides Sub FillSqlCheckCommands()
            ' Without a worker nothing is queried and the existing queue is left untouched.
            If DatabaseWorker Is Nothing Then
                Exit Sub
            End If

            ' Lists each module in sys.sql_modules, such as procedures, views, functions or
            ' triggers, with its schema, name, type_desc and full source text. Passing Nothing as
            ' the first argument selects the handler overload without a handler.
            Dim dt As DataTable = DirectCast(DatabaseWorker, SqlServerWorker).GetDataTable(Nothing, CommandType.Text, "SELECT DISTINCT s.name AS Object_Schema," &
                                                                                                                       "                o.name AS Object_Name," &
                                                                                                                       "                o.type_desc," &
                                                                                                                       "                m.definition as Object_Definition " &
                                                                                                                       "FROM sys.sql_modules m " &
                                                                                                                       "INNER JOIN sys.objects o ON m.object_id=o.object_id " &
                                                                                                                       "INNER JOIN sys.schemas s ON s.schema_id=o.schema_id;")

            ' Soit une erreur ou DataBase=False ==> Aucune database ==> on quitte
            If dt Is Nothing Then
                Exit Sub
            End If

            ' Clearing only after a table was obtained means a failed query keeps the previous
            ' queue. From here the queue is rebuilt from scratch.
            SqlCheckCommands.Clear()

            ' Every branch of the Select below assigns cmd, so no command from a previous row
            ' carries over.
            Dim cmd As SqlCheckCommand

            For Each dt_row As DataRow In dt.Rows
                ' This is the key for both the command and the header checks; schema "dbo" and
                ' name "GetUser" give "dbo.GetUser".
                Dim Object_Name As String = dt_row.Item("Object_Schema").ToString().Trim() & "." & dt_row.Item("Object_Name").ToString().Trim()
                Dim Object_Definition As String = dt_row.Item("Object_Definition").ToString().Trim()
                Select Case dt_row.Item("type_desc").ToString().Trim()
                    ' Contains and Replace are ordinal and case-sensitive. "CREATE PROCEDURE
                    ' dbo.GetUser AS ..." passes the check and becomes "ALTER PROCEDURE
                    ' dbo.GetUser AS ...". A header written as [dbo].[GetUser] fails the check and
                    ' raises the warning. Replace changes every occurrence of the phrase in the
                    ' text, not only the header.
                    Case "SQL_STORED_PROCEDURE"
                        ' Contrairement à d'autres bases, On peut avoir la définition complette lors de la création et on a directement le ALTER PROCEDURE
                        ' ==> Il suffit d'appliquer le script à la base lors de la création
                        If Object_Definition.Contains("PROCEDURE " & Object_Name) Then
                            cmd = New SqlCheckCommand(Object_Name, SqlModuleType.ProcedureStockee, Object_Definition.Replace("CREATE PROCEDURE", "ALTER PROCEDURE"))
                        Else
                            cmd = Nothing
                            UserMessage.MessageWarning(My.Resources.GallaTor_Data_SqlServer.BaseSqlServerUpgrader_FillSqlCheckCommands_Warn_Titel, My.Resources.GallaTor_Data_SqlServer.BaseSqlServerUpgrader_FillSqlCheckCommands_Warn_Message.ToFormatInvariant(Object_Name))
                        End If
                    Case "VIEW"
                        ' A schema-bound view gives no command and no warning; the "WITH
                        ' SCHEMABINDING" test is case-sensitive as well.
                        If Object_Definition.Contains("VIEW " & Object_Name) Then
                            cmd = If(Object_Definition.Contains("WITH SCHEMABINDING"),
                                    Nothing,
                                    New SqlCheckCommand(Object_Name, SqlModuleType.Vue, Object_Definition.Replace("CREATE VIEW", "ALTER VIEW"))
                                )
                        Else
                            cmd = Nothing
                            UserMessage.MessageWarning(My.Resources.GallaTor_Data_SqlServer.BaseSqlServerUpgrader_FillSqlCheckCommands_Warn_Titel, My.Resources.GallaTor_Data_SqlServer.BaseSqlServerUpgrader_FillSqlCheckCommands_Warn_Message.ToFormatInvariant(Object_Name))
                        End If
                    Case "SQL_SCALAR_FUNCTION"
                        ' Only SQL_SCALAR_FUNCTION reaches this branch; table-valued functions
                        ' fall to Case Else.
                        If Object_Definition.Contains("FUNCTION " & Object_Name) Then
                            cmd = If(Object_Definition.Contains("WITH SCHEMABINDING"),
                                    Nothing,
                                    New SqlCheckCommand(Object_Name, SqlModuleType.Fonction, Object_Definition.Replace("CREATE FUNCTION", "ALTER FUNCTION"))
                                )
                        Else
                            cmd = Nothing
                            UserMessage.MessageWarning(My.Resources.GallaTor_Data_SqlServer.BaseSqlServerUpgrader_FillSqlCheckCommands_Warn_Titel, My.Resources.GallaTor_Data_SqlServer.BaseSqlServerUpgrader_FillSqlCheckCommands_Warn_Message.ToFormatInvariant(Object_Name))
                        End If
                    ' Any other type_desc, for instance a trigger, is skipped silently with no
                    ' warning.
                    Case Else
                        cmd = Nothing
                End Select

                ' Every row passes through the filter, including those that produced Nothing. An
                ' override must keep rejecting Nothing, or Nothing entries end up in the queue.
                If FilterSqlCheckCommands(cmd) Then
                    SqlCheckCommands.Enqueue(cmd)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The default drops only the rows that produced no command. Overrides can refuse more, for
        ''' example by name or module type.
        ''' </summary>
        Protected Overridable Function FilterSqlCheckCommands(elt As SqlCheckCommand) As Boolean
            Return elt IsNot Nothing
        End Function

    End Class

End Namespace
