' Adapts the shared database worker to ODBC. The constructor passes the ODBC type, the connection
' string, a fixed 60, the database name and the schema to the base, then splits the connection
' string into DSN, user, password, driver, data file and a leftover complement. The base obtains
' connections and data adapters through the two overridden hooks, which always produce ODBC
' objects. The long run of overloads adds no logic: each forwards to the same-named base method
' and only narrows the parameter array to OdbcParameter. The shared BuildConnectionString
' functions write strings in the key layout that the parsing routine takes apart again.
Imports System.Data.Common
Imports System.Data.Odbc
Imports GallaTor.Common

Namespace GallaTor.Data.Common
    ''' <summary>
    ''' Declared MustInherit, so a derived class must call the protected constructor with a
    ''' connection string, database name and schema.
    ''' </summary>
    Public MustInherit Class OdbcWorker
        Inherits DBWorker

        ''' <summary>
        ''' These four fields are written only by Local_ProcessConnectionString; a key missing from
        ''' the connection string leaves its field as an empty string.
        ''' </summary>
        Private _Driver As String
        Private _Dsn As String
        Private _ComplementChaineConnexion As String
        Private _DataFile As String

        ''' <summary>
        ''' The private parser is called directly, so the empty-string check in
        ''' ProcessConnectionString is not applied when the object is built.
        ''' </summary>
        Protected Sub New(sChaineConnexion As String, sDatabaseName As String, schema As String)
            MyBase.New(DatabaseTypeEnum.Odbc, sChaineConnexion, 60, sDatabaseName, schema)
            Local_ProcessConnectionString(sChaineConnexion)
        End Sub

        Private Sub Local_ProcessConnectionString(sChaineConnexion As String)
            ' Each recognised key is removed from this dictionary right after it is read, so only
            ' the parts no branch below consumed remain for the complement that is built at the
            ' end.
            Dim cs As Dictionary(Of String, String) = sChaineConnexion.ParseConnectionString

            If cs.ContainsKey("DSN") Then
                Me._Dsn = cs("DSN")
                cs.Remove("DSN")
            Else
                Me._Dsn = ""
            End If

            ' When both keys are present, Uid is applied first and User second, so User wins:
            ' "Uid=a;User=b" leaves the user as b. Both keys are removed either way, and the user
            ' is set to an empty string only when neither key exists.
            If cs.ContainsKey("Uid") Or cs.ContainsKey("User") Then
                If cs.ContainsKey("Uid") Then
                    SetUser(cs("Uid"))
                    cs.Remove("Uid")
                End If
                If cs.ContainsKey("User") Then
                    SetUser(cs("User"))
                    cs.Remove("User")
                End If
            Else
                SetUser("")
            End If

            ' The password goes to the base through SetPassword rather than into a field of this
            ' class, and it is reset to an empty string when absent.
            If cs.ContainsKey("Pwd") Then
                SetPassword(cs("Pwd"))
                cs.Remove("Pwd")
            Else
                SetPassword("")
            End If

            If cs.ContainsKey("Driver") Then
                Me._Driver = cs("Driver")
                cs.Remove("Driver")
            Else
                Me._Driver = ""
            End If

            ' DBQ is the key that the five-argument BuildConnectionString writes for the data
            ' file, so that value comes back here as DataFile.
            If cs.ContainsKey("DBQ") Then
                Me._DataFile = cs("DBQ")
                cs.Remove("DBQ")
            Else
                Me._DataFile = ""
            End If

            ' Each leftover pair is written back as ";Key=Value" with a leading separator, in the
            ' dictionary's enumeration order. For example, if only A=1 and B=2 remain, the
            ' complement is ";A=1;B=2", and if nothing remains it is an empty string.
            Dim sb As New Text.StringBuilder
            For Each oneConnectionStringPart As KeyValuePair(Of String, String) In cs
                sb.Append(";" & oneConnectionStringPart.Key & "=" & oneConnectionStringPart.Value)
            Next
            Me._ComplementChaineConnexion = sb.ToString
        End Sub

        ''' <summary>
        ''' Both Nothing and an empty string raise ArgumentNullException. Otherwise every derived
        ''' field, plus the user and password, is recomputed from the new string, because each
        ''' branch of the parser assigns a value whether or not its key is found.
        ''' </summary>
        Protected Overrides Sub ProcessConnectionString(sChaineConnexion As String)
            If String.IsNullOrEmpty(sChaineConnexion) Then Throw New ArgumentNullException(NameOf(sChaineConnexion))
            Local_ProcessConnectionString(sChaineConnexion)
        End Sub

        ''' <summary>
        ''' Sealed so that derived classes cannot switch provider. The connection is built from
        ''' e.ConnectionString rather than from the ChaineConnexion property, and it is handed back
        ''' unopened through the event arguments.
        ''' </summary>
        Protected NotOverridable Overrides Sub OnDBConnectionNeeded(e As DBConnectionInitializationEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            e.Connection = New OdbcConnection(e.ConnectionString)
        End Sub

        ''' <summary>
        ''' The adapter is created with no command attached; this hook only supplies the ODBC
        ''' adapter type to the base.
        ''' </summary>
        Protected NotOverridable Overrides Sub OnDBDataAdapterNeeded(e As DBDataAdapterInitializationEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            e.DataAdapter = New OdbcDataAdapter()
        End Sub

        ''' <summary>
        ''' Every read creates a new, unopened OdbcConnection from ChaineConnexion, so two reads
        ''' never return the same object and the caller must dispose each one it takes.
        ''' </summary>
        Public ReadOnly Property Connexion As OdbcConnection
            Get
                Return New OdbcConnection(ChaineConnexion)
            End Get
        End Property

        Public ReadOnly Property Driver As String
            Get
                Return Me._Driver
            End Get
        End Property

        Public ReadOnly Property Dsn As String
            Get
                Return Me._Dsn
            End Get
        End Property

        ''' <summary>
        ''' Either empty or starts with ";", so it can be appended directly to another connection
        ''' string, for example as the last argument of the five-argument BuildConnectionString.
        ''' </summary>
        Public ReadOnly Property ComplementChaineConnexion As String
            Get
                Return Me._ComplementChaineConnexion
            End Get
        End Property

        Public ReadOnly Property DataFile As String
            Get
                Return Me._DataFile
            End Get
        End Property

        ''' <summary>
        ''' From here to the end of the handler-free group, every overload passes its arguments
        ''' through unchanged in the same order. Only the OdbcParameter array type differs from the
        ''' base signature, so callers get compile-time checking that they pass ODBC parameters.
        ''' </summary>
        Public Overloads Function ExecuteScalar(eCommandType As CommandType, sCommandText As String, iTimeout As Integer, ParamArray oCommandParameters() As OdbcParameter) As Object
            Return MyBase.ExecuteScalar(eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        Public Overloads Function ExecuteScalar(eCommandType As CommandType, sCommandText As String, ParamArray oCommandParameters() As OdbcParameter) As Object
            Return MyBase.ExecuteScalar(eCommandType, sCommandText, oCommandParameters)
        End Function

        ''' <summary>
        ''' The difference between the transactional and non-transactional forms lies entirely in
        ''' the base methods; this wrapper only forwards to them.
        ''' </summary>
        Public Overloads Function ExecuteNonQueryNotTransactionnal(eCommandType As CommandType,
                                                                   sCommandText As String,
                                                                   ParamArray oCommandParameters() As OdbcParameter) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Overloads Function ExecuteNonQueryNotTransactionnal(eCommandType As CommandType,
                                                                   sCommandText As String,
                                                                   iTimeout As Integer,
                                                                   ParamArray oCommandParameters() As OdbcParameter) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        Public Overloads Function ExecuteNonQuery(eCommandType As CommandType,
                                                   sCommandText As String,
                                                   ParamArray oCommandParameters() As OdbcParameter) As QueryResult
            Return MyBase.ExecuteNonQuery(eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Overloads Function ExecuteNonQuery(eCommandType As CommandType,
                                                   sCommandText As String,
                                                   iTimeout As Integer,
                                                   ParamArray oCommandParameters() As OdbcParameter) As QueryResult
            Return MyBase.ExecuteNonQuery(eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        ''' <summary>
        ''' The row predicate is forwarded as it stands; how its result is used belongs to the base
        ''' ExecuteReader.
        ''' </summary>
        Public Overloads Function ExecuteReader(eCommandType As CommandType,
                                                 sCommandText As String,
                                                 iTimeout As Integer,
                                                 pOnRead As Predicate(Of DbDataReader),
                                                 ParamArray oCommandParameters() As OdbcParameter) As QueryResult
            Return MyBase.ExecuteReader(eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters)
        End Function

        Public Overloads Function ExecuteReader(eCommandType As CommandType,
                                                 sCommandText As String,
                                                 pOnRead As Predicate(Of DbDataReader),
                                                 ParamArray oCommandParameters() As OdbcParameter) As QueryResult
            Return MyBase.ExecuteReader(eCommandType, sCommandText, pOnRead, oCommandParameters)
        End Function

        Public Overloads Function GetDataSet(eCommandType As CommandType,
                                              sCommandText As String,
                                              iTimeOut As Integer,
                                              ParamArray oCommandParameters() As OdbcParameter) As DataSet
            Return MyBase.GetDataSet(eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Overloads Function GetDataSet(eCommandType As CommandType,
                                              sCommandText As String,
                                              ParamArray oCommandParameters() As OdbcParameter) As DataSet
            Return MyBase.GetDataSet(eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Overloads Function GetDataTable(eCommandType As CommandType,
                                              sCommandText As String,
                                              iTimeOut As Integer,
                                              ParamArray oCommandParameters() As OdbcParameter) As DataTable
            Return MyBase.GetDataTable(eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        ''' <summary>
        ''' Marked Obsolete, so callers get a compiler warning that points them to the
        ''' handler-taking GetDataTable overload further down. It still works and forwards like the
        ''' others.
        ''' </summary>
        <Obsolete("Avez-vous pensé à utiliser le handler ?")>
        Public Overloads Function GetDataTable(eCommandType As CommandType,
                                              sCommandText As String,
                                              ParamArray oCommandParameters() As OdbcParameter) As DataTable
            Return MyBase.GetDataTable(eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Overloads Function GetDataRow(eCommandType As CommandType,
                                              sCommandText As String,
                                              iTimeOut As Integer,
                                              ParamArray oCommandParameters() As OdbcParameter) As DataRow
            Return MyBase.GetDataRow(eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Overloads Function GetDataRow(eCommandType As CommandType,
                                              sCommandText As String,
                                              ParamArray oCommandParameters() As OdbcParameter) As DataRow
            Return MyBase.GetDataRow(eCommandType, sCommandText, oCommandParameters)
        End Function

        ''' <summary>
        ''' Each handler-taking overload from here on repeats the pattern above, with the
        ''' DataProcessingEventArgs handler passed as the first argument to the matching base
        ''' method.
        ''' </summary>
        Public Overloads Function ExecuteScalar(handler As EventHandler(Of DataProcessingEventArgs), eCommandType As CommandType, sCommandText As String, iTimeout As Integer, ParamArray oCommandParameters() As OdbcParameter) As Object
            Return MyBase.ExecuteScalar(handler, eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        Public Overloads Function ExecuteScalar(handler As EventHandler(Of DataProcessingEventArgs), eCommandType As CommandType, sCommandText As String, ParamArray oCommandParameters() As OdbcParameter) As Object
            Return MyBase.ExecuteScalar(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Overloads Function ExecuteNonQueryNotTransactionnal(handler As EventHandler(Of DataProcessingEventArgs),
                                                                   eCommandType As CommandType,
                                                                   sCommandText As String,
                                                                   ParamArray oCommandParameters() As OdbcParameter) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Overloads Function ExecuteNonQueryNotTransactionnal(handler As EventHandler(Of DataProcessingEventArgs),
                                                                   eCommandType As CommandType,
                                                                   sCommandText As String,
                                                                   iTimeout As Integer,
                                                                   ParamArray oCommandParameters() As OdbcParameter) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        Public Overloads Function ExecuteNonQuery(handler As EventHandler(Of DataProcessingEventArgs),
                                                  eCommandType As CommandType,
                                                  sCommandText As String,
                                                  ParamArray oCommandParameters() As OdbcParameter) As QueryResult
            Return MyBase.ExecuteNonQuery(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Overloads Function ExecuteNonQuery(handler As EventHandler(Of DataProcessingEventArgs),
                                                   eCommandType As CommandType,
                                                   sCommandText As String,
                                                   iTimeout As Integer,
                                                   ParamArray oCommandParameters() As OdbcParameter) As QueryResult
            Return MyBase.ExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        Public Overloads Function ExecuteReader(handler As EventHandler(Of DataProcessingEventArgs),
                                                 eCommandType As CommandType,
                                                 sCommandText As String,
                                                 iTimeout As Integer,
                                                 pOnRead As Predicate(Of DbDataReader),
                                                 ParamArray oCommandParameters() As OdbcParameter) As QueryResult
            Return MyBase.ExecuteReader(handler, eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters)
        End Function

        Public Overloads Function ExecuteReader(handler As EventHandler(Of DataProcessingEventArgs),
                                                 eCommandType As CommandType,
                                                 sCommandText As String,
                                                 pOnRead As Predicate(Of DbDataReader),
                                                 ParamArray oCommandParameters() As OdbcParameter) As QueryResult
            Return MyBase.ExecuteReader(handler, eCommandType, sCommandText, pOnRead, oCommandParameters)
        End Function

        Public Overloads Function GetDataSet(handler As EventHandler(Of DataProcessingEventArgs),
                                              eCommandType As CommandType,
                                              sCommandText As String,
                                              iTimeOut As Integer,
                                              ParamArray oCommandParameters() As OdbcParameter) As DataSet
            Return MyBase.GetDataSet(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Overloads Function GetDataSet(handler As EventHandler(Of DataProcessingEventArgs),
                                              eCommandType As CommandType,
                                              sCommandText As String,
                                              ParamArray oCommandParameters() As OdbcParameter) As DataSet
            Return MyBase.GetDataSet(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Overloads Function GetDataTable(handler As EventHandler(Of DataProcessingEventArgs),
                                              eCommandType As CommandType,
                                              sCommandText As String,
                                              iTimeOut As Integer,
                                              ParamArray oCommandParameters() As OdbcParameter) As DataTable
            Return MyBase.GetDataTable(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Overloads Function GetDataTable(handler As EventHandler(Of DataProcessingEventArgs),
                                              eCommandType As CommandType,
                                              sCommandText As String,
                                              ParamArray oCommandParameters() As OdbcParameter) As DataTable
            Return MyBase.GetDataTable(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Overloads Function GetDataRow(handler As EventHandler(Of DataProcessingEventArgs),
                                              eCommandType As CommandType,
                                              sCommandText As String,
                                              iTimeOut As Integer,
                                              ParamArray oCommandParameters() As OdbcParameter) As DataRow
            Return MyBase.GetDataRow(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Overloads Function GetDataRow(handler As EventHandler(Of DataProcessingEventArgs),
                                              eCommandType As CommandType,
                                              sCommandText As String,
                                              ParamArray oCommandParameters() As OdbcParameter) As DataRow
            Return MyBase.GetDataRow(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        ''' <summary>
        ''' Values are concatenated with no quoting. For example, ("src", "u", "p") gives
        ''' "DSN=src;Uid=u;Pwd=p", which the parser reads back as Dsn "src", user "u", password "p"
        ''' and an empty complement.
        ''' </summary>
        Public Shared Function BuildConnectionString(sDsn As String, sUser As String, sPwd As String) As String
            Return "DSN=" & sDsn & ";Uid=" & sUser & ";Pwd=" & sPwd
        End Function

        ''' <summary>
        ''' "DSN=src" alone parses back with an empty user, an empty password and an empty
        ''' complement.
        ''' </summary>
        Public Shared Function BuildConnectionString(sDsn As String) As String
            Return "DSN=" & sDsn
        End Function

        ''' <summary>
        ''' The driver name is wrapped in braces, and sComplement is appended with no separator, so
        ''' it must begin with ";". For example, ("X", "data.db", "u", "p", ";A=1") gives
        ''' "Driver={X};DBQ=data.db;User=u;Pwd=p;A=1". Passing an existing worker's
        ''' ComplementChaineConnexion carries its leftover parts over.
        ''' </summary>
        Public Shared Function BuildConnectionString(sDriver As String, sDataFile As String, sUser As String, sPwd As String, sComplement As String) As String
            Return "Driver={" & sDriver & "};DBQ=" & sDataFile & ";User=" & sUser & ";Pwd=" & sPwd & sComplement
        End Function

    End Class
End Namespace
