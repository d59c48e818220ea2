' Drives database upgrades for Azure SQL Server through the generic base upgrader and declares
' that it supports the module check. After an update, FillSqlCheckCommands reads every SQL module
' definition from the catalog and turns procedures, views and scalar functions into ALTER scripts,
' presumably rerun as a check. Each candidate passes through the overridable
' FilterSqlCheckCommands before it is queued, and skipped rows reach the filter as Nothing.
Imports GallaTor.UI.Core
Imports GallaTor.Common
Imports os = My.Resources.GallaTor_Data_SqlServerAzure


Namespace GallaTor.Data.SqlServerAzure
Public MustInherit Class BaseSqlServerAzureUpgrader(Of TWorker As SqlServerAzureWorker, TUpdater As BaseSqlServerAzureUpdater)

    Inherits BaseDatabaseUpgrader(Of TWorker, TUpdater)


#Region "CONSTRUCTEURS"

    'Standard constructor
    Protected Sub New(ByVal db As TWorker, ByVal dbChecker As IDatabaseChecker, ByVal defaultTimeOut As Integer)

        MyBase.New(db, dbChecker, defaultTimeOut)

    End Sub

#End Region 'CONSTRUCTEURS


#Region "TOOLS"

    'Indicates whether the class supports auto module check
    Public Overrides Function InternalSupportsModuleCheck() As Boolean
        ' Returning True switches on the base class's module check, which then relies on
        ' FillSqlCheckCommands.
        Return True
    End Function

#End Region 'TOOLS


#Region "CHECK SQL AFTER UPDATE"

    'Fill sql check commands
    Protected Overrides Sub FillSqlCheckCommands()

        ' The queue is left untouched when there is no worker or, below, when the catalog query
        ' returns no table.
        If Me.DatabaseWorker Is Nothing Then Return

        ' Joins sys.sql_modules with sys.objects and sys.schemas to get each module's schema,
        ' name, type and full source text.
        Dim checkCommands As DataTable = DirectCast(Me.DatabaseWorker, SqlServerAzureWorker).GetDataTable(Nothing, CommandType.Text, "SELECT DISTINCT s.name AS Object_Schema, " + _
               "               o.name AS Object_Name, " + _
               "               o.type_desc, " + _
               "               m.definition as Object_Definition " + _
               "FROM sys.sql_modules m " + _
               "INNER JOIN sys.objects o ON m.object_id=o.object_id " + _
               "INNER JOIN sys.schemas s ON s.schema_id=o.schema_id;")
        If checkCommands Is Nothing Then Return

        ' Cleared only after the query succeeds, so a failed read keeps the previous queue.
        Me.SqlCheckCommands.Clear()

        For Each Row As DataRow In checkCommands.Rows

            ' The identifier is "schema.name", for example "dbo.GetOrders"; the Contains tests
            ' below need that exact unbracketed form, so a definition written as [dbo].[GetOrders]
            ' triggers the warning and is skipped.
            Dim itemIdentifier As String = Row("Object_Schema").ToString.Trim + "." + Row("Object_Name").ToString.Trim
            Dim originalDefinition As String = Row("Object_Definition").ToString.Trim
            Dim objectTypeDesc As String = Row("type_desc").ToString.Trim

            Dim currentCheckCommand As SqlCheckCommand

            Select Case objectTypeDesc

                Case "SQL_STORED_PROCEDURE" 'Procedure stockée
                    If originalDefinition.Contains("PROCEDURE " + itemIdentifier) Then
                        ' Turning CREATE into ALTER lets the stored definition be run again
                        ' against an object that already exists.
                        currentCheckCommand = New SqlCheckCommand(itemIdentifier, SqlModuleType.ProcedureStockee, originalDefinition.Replace("CREATE PROCEDURE", "ALTER PROCEDURE"))
                    Else
                        currentCheckCommand = Nothing
                        UserMessage.MessageWarning(os.BaseSqlServerAzureUpgrader_FillSqlCheckCommands_Warn_Titel, _
                               os.BaseSqlServerAzureUpgrader_FillSqlCheckCommands_Warn_Message.ToFormatInvariant(itemIdentifier))
                    End If

                Case "VIEW" 'Vue
                    If originalDefinition.Contains("VIEW " + itemIdentifier) Then
                        ' Schema-bound views are skipped silently, without the warning given for a
                        ' name mismatch.
                        currentCheckCommand = If(originalDefinition.Contains("WITH SCHEMABINDING"), Nothing, New SqlCheckCommand(itemIdentifier, SqlModuleType.Vue, originalDefinition.Replace("CREATE VIEW", "ALTER VIEW")))
                    Else
                        currentCheckCommand = Nothing
                        UserMessage.MessageWarning(os.BaseSqlServerAzureUpgrader_FillSqlCheckCommands_Warn_Titel, _
                               os.BaseSqlServerAzureUpgrader_FillSqlCheckCommands_Warn_Message.ToFormatInvariant(itemIdentifier))
                    End If

                Case "SQL_SCALAR_FUNCTION" 'Fonction
                    If originalDefinition.Contains("FUNCTION " + itemIdentifier) Then
                        currentCheckCommand = If(originalDefinition.Contains("WITH SCHEMABINDING"), Nothing, New SqlCheckCommand(itemIdentifier, SqlModuleType.Fonction, originalDefinition.Replace("CREATE FUNCTION", "ALTER FUNCTION")))
                    Else
                        currentCheckCommand = Nothing
                        UserMessage.MessageWarning(os.BaseSqlServerAzureUpgrader_FillSqlCheckCommands_Warn_Titel, _
                               os.BaseSqlServerAzureUpgrader_FillSqlCheckCommands_Warn_Message.ToFormatInvariant(itemIdentifier))
                    End If

                ' Every other module type, such as triggers or table-valued functions, yields
                ' Nothing.
                Case Else
                    currentCheckCommand = Nothing

            End Select

            ' The filter always receives the candidate, Nothing included, so only its result
            ' decides whether anything is queued.
            If FilterSqlCheckCommands(currentCheckCommand) Then SqlCheckCommands.Enqueue(currentCheckCommand)

        Next 'Row

    End Sub


    'To override to filter sql checking commands
    Protected Overridable Function FilterSqlCheckCommands(ByVal elt As SqlCheckCommand) As Boolean
        ' The default keeps every non-null command; an override that returns True for Nothing
        ' would put Nothing into the queue.
        Return Not elt Is Nothing
    End Function

#End Region 'CHECK SQL AFTER UPDATE

End Class 'BaseSqlServerAzureUpgrader
End Namespace
