' Runs queries against a SQL Server (Azure) database through the DBWorker base. The constructor
' and ProcessConnectionString parse a semicolon-separated connection string into server, instance,
' database, trust mode and attached-file fields, and hand user and password to the base. The two
' NotOverridable hooks fill their event arguments with a SqlClient connection and data adapter.
' The ExecuteXXX and GetDataXXX overloads accept only SqlParameter arrays and forward them to the
' base as DbParameter arrays, with or without a DataProcessingEventArgs handler. Version and
' update date are text rows in dbo.DB_PROPERTIES: PopulateDatabase creates and seeds them, and
' FindDatabaseVersion and FindDatabaseUpdateDate read them back.
Imports System.Collections.Specialized
Imports System.Data.Common
Imports System.Diagnostics.CodeAnalysis
Imports GallaTor.Common

Namespace GallaTor.Data.SqlServerAzure

    ''' <summary>
    ''' Fournit les routines de base pour l'interrogation d'une base de données SQL Server.
    ''' </summary>
    <DebuggerStepThrough()>
    Public MustInherit Class SqlServerAzureWorker
        Inherits DBWorker

        ''' <summary>
        ''' These fields are written only by Local_ProcessConnectionString and are never reset
        ''' there. A key missing from a later connection string therefore leaves the earlier value
        ''' in place.
        ''' </summary>
        Private _Serveur As String
        Private _Instance As String
        Private _Database As String
        Private _TrustedCnx As Boolean
        Private _AttachDbFileName As String

#Region " Constructeur "

        Protected Sub New(sChaineConnexion As String, sDatabaseName As String, schema As String)
            MyBase.New(Common.DatabaseTypeEnum.SqlServerAzure, sChaineConnexion, 60, sDatabaseName, schema)
            ' Calls the private parser directly rather than the overridable
            ' ProcessConnectionString. The null-or-empty check of the override does not run on
            ' this path.
            Local_ProcessConnectionString(sChaineConnexion)
        End Sub

        ''' <summary>
        ''' Runs the base parsing first, then reads the keys this class exposes. Keys are compared
        ''' exactly and case-sensitively, with no trimming: "Server=srv" matches, but "server=srv"
        ''' and "Server = srv" do not.
        ''' </summary>
        Private Sub Local_ProcessConnectionString(sChaineConnexion As String)
            MyBase.ProcessConnectionString(sChaineConnexion)

            ' Il faut maintenant analyser la chaine de connexion
            Dim ValeursCnx As String() = sChaineConnexion.Split(";".ToCharArray())
            Dim subVal As String() = Nothing
            Dim User As String = ""

            For iLoop As Integer = 0 To ValeursCnx.Length - 1
                ' Each pair is split at the first "=" only, so a value such as "a=b" stays whole.
                ' A ";" inside a value would already have cut it in two.
                subVal = ValeursCnx(iLoop).Split("=".ToCharArray(), 2)

                ' An unknown key, or the empty piece left by a trailing ";", matches no case and
                ' is ignored. A recognised key written without "=" leaves subVal with one element,
                ' and reading subVal(1) then raises IndexOutOfRangeException.
                Select Case subVal(0)
                    Case "Server"
                        ' "srv\inst" gives server "srv" and instance "inst". "srv" gives an empty
                        ' instance. A value with two backslashes keeps only its first part as
                        ' server and also gets an empty instance.
                        Dim tmp As String() = subVal(1).Split("\".ToCharArray())
                        _Serveur = CStr(tmp(0))
                        _Instance = If(tmp.Length = 2, CStr(tmp(1)), String.Empty)
                    Case "Database"
                        _Database = CStr(subVal(1))
                    Case "Trusted_Connection"
                        ' Il peut y avoir plusieures possibilisé
                        Select Case subVal(1).ToUpperInvariant()
                            ' These spellings match here in any case.
                            Case "TRUE", "YES", "SSPI"
                                _TrustedCnx = True
                            Case "FALSE", "NO"
                                _TrustedCnx = False
                            Case Else
                                ' CBool accepts numbers such as "1" or "0", where non-zero is
                                ' True. Any other text raises InvalidCastException.
                                _TrustedCnx = CBool(subVal(1))
                        End Select
                    ' Only the exact spellings "User" and "Pwd" are read here; other spellings of
                    ' these keys are ignored by this parser.
                    Case "User"
                        User = CStr(subVal(1))
                    Case "Pwd"
                        ' The password goes straight to the base and is not kept in a field of
                        ' this class.
                        SetPassword(CStr(subVal(1)))
                    Case "AttachDbFilename"
                        _AttachDbFileName = CStr(subVal(1))
                End Select
            Next

            ' Runs once after the loop, so the order of User and Trusted_Connection in the string
            ' does not matter. User is empty when the key is absent.
            SetUser(User, _TrustedCnx)
        End Sub

#End Region

        ' Traitement de la chaine de connexion
        Protected Overrides Sub ProcessConnectionString(sChaineConnexion As String)
            ' An empty string is rejected too, and with ArgumentNullException rather than
            ' ArgumentException.
            If String.IsNullOrEmpty(sChaineConnexion) Then
                Throw New ArgumentNullException(NameOf(sChaineConnexion))
            End If

            Local_ProcessConnectionString(sChaineConnexion)
        End Sub

        Protected NotOverridable Overrides Sub OnDBConnectionNeeded(e As DBWorker.DBConnectionInitializationEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            ' The connection is built from the string carried by the event arguments, not from the
            ' parsed fields.
            e.Connection = New SqlClient.SqlConnection(e.ConnectionString)
        End Sub

        Protected NotOverridable Overrides Sub OnDBDataAdapterNeeded(e As DBWorker.DBDataAdapterInitializationEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            ' The adapter is created with no command attached.
            e.DataAdapter = New SqlClient.SqlDataAdapter
        End Sub

        Protected Overrides Function FindDatabaseVersion() As DBVersion
            ' The property name is formatted into the SQL text rather than passed as a parameter,
            ' so it must not contain a single quote.
            Dim res As Object = ExecuteScalar(CommandType.Text, "SELECT value FROM dbo.DB_PROPERTIES WHERE (PropName='{0}');".ToFormatInvariant(DatabaseVersionPropertyName))

            ' Value is stored as text, so CInt converts it: the "0" written by PopulateDatabase
            ' gives DBVersion(0). Non-numeric text raises InvalidCastException. A Nothing result
            ' returns Nothing.
            If res IsNot Nothing Then
                Return New DBVersion(CInt(res))
            Else
                Return Nothing
            End If
        End Function

        Protected Overrides Function FindDatabaseUpdateDate() As Date
            Dim res As Object = ExecuteScalar(CommandType.Text, "SELECT value FROM dbo.DB_PROPERTIES WHERE (PropName='{0}');".ToFormatInvariant(DatabaseUpdateDatePropertyName))

            ' CDate parses the stored text with the current culture, matching how PopulateDatabase
            ' writes it. A Nothing result returns Date.MinValue.
            Return If(res Is Nothing, Date.MinValue, CDate(res))
        End Function

#Region " Properties "

        Public ReadOnly Property Serveur As String
            Get
                Return _Serveur
            End Get
        End Property

        ''' <summary>
        ''' Empty when the Server value had no single backslash part. Nothing until a Server key has
        ''' been parsed.
        ''' </summary>
        Public ReadOnly Property InstanceSqlServer As String
            Get
                Return _Instance
            End Get
        End Property

        ''' <summary>
        ''' Nothing when the connection string has no Database key; GetTableNames substitutes an
        ''' empty string in that case.
        ''' </summary>
        Public ReadOnly Property Database As String
            Get
                Return _Database
            End Get
        End Property

        Public ReadOnly Property UserDomaine As String
            Get
                Dim tmp As String() = My.User.CurrentPrincipal.Identity.Name.Split("\".ToCharArray())
                Return If(_TrustedCnx, tmp(0), String.Empty)
            End Get
        End Property

        Public ReadOnly Property TrustedConnection As Boolean
            Get
                Return _TrustedCnx
            End Get
        End Property

        ''' <summary>
        ''' Nothing unless the string has a key spelled exactly "AttachDbFilename".
        ''' </summary>
        Public ReadOnly Property AttachDatabaseFileName As String
            Get
                Return _AttachDbFileName
            End Get
        End Property

#End Region

#Region " ExecuteScalar "

        Public Overloads Function ExecuteScalar(eCommandType As CommandType,
                                                sCommandText As String,
                                                iTimeout As Integer,
                                                ParamArray oCommandParameters() As SqlClient.SqlParameter) As Object
            ' CType here is an array reference conversion allowed by array covariance, since
            ' SqlParameter derives from DbParameter. The base receives the same array and its
            ' elements are not converted. A call with no parameters passes an empty array, not
            ' Nothing. Every overload below forwards the same way.
            Return MyBase.ExecuteScalar(eCommandType, sCommandText, iTimeout, CType(oCommandParameters, DbParameter()))
        End Function

        Public Overloads Function ExecuteScalar(eCommandType As CommandType,
                                                sCommandText As String,
                                                ParamArray oCommandParameters() As SqlClient.SqlParameter) As Object
            Return MyBase.ExecuteScalar(eCommandType, sCommandText, CType(oCommandParameters, DbParameter()))
        End Function

#End Region

#Region " ExecuteNonQuery "

        Public Overloads Function ExecuteNonQueryNotTransactionnal(eCommandType As CommandType,
                                                                   sCommandText As String,
                                                                   iTimeout As Integer,
                                                                   ParamArray oCommandParameters() As SqlClient.SqlParameter) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, iTimeout, CType(oCommandParameters, DbParameter()))
        End Function

        Public Overloads Function ExecuteNonQueryNotTransactionnal(eCommandType As CommandType,
                                                                   sCommandText As String,
                                                                   ParamArray oCommandParameters() As SqlClient.SqlParameter) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, CType(oCommandParameters, DbParameter()))
        End Function

        Public Overloads Function ExecuteNonQuery(eCommandType As CommandType,
                                                  sCommandText As String,
                                                  ParamArray oCommandParameters() As SqlClient.SqlParameter) As QueryResult
            ' Overloads without iTimeout call the base overload without one, so the timeout
            ' applied is whatever the base uses.
            Return MyBase.ExecuteNonQuery(eCommandType, sCommandText, CType(oCommandParameters, DbParameter()))
        End Function

        Public Overloads Function ExecuteNonQuery(eCommandType As CommandType,
                                                  sCommandText As String,
                                                  iTimeout As Integer,
                                                  ParamArray oCommandParameters() As SqlClient.SqlParameter) As QueryResult
            Return MyBase.ExecuteNonQuery(eCommandType, sCommandText, iTimeout, CType(oCommandParameters, DbParameter()))
        End Function

#End Region

#Region " ExecuteReader "

        ''' <summary>
        ''' Lit le résultat en faisant des appels succéssifs sur la méthode passée en paramètre.
        ''' </summary>
        Public Overloads Function ExecuteReader(eCommandType As CommandType,
                                                sCommandText As String,
                                                iTimeout As Integer,
                                                pOnRead As Predicate(Of DbDataReader),
                                                ParamArray oCommandParameters() As SqlClient.SqlParameter) As QueryResult
            ' pOnRead is passed through unchanged, and the callback sees the reader typed as
            ' DbDataReader.
            Return MyBase.ExecuteReader(eCommandType, sCommandText, iTimeout, pOnRead, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Lit le résultat en faisant des appels succéssifs sur la méthode passée en paramètre.
        ''' </summary>
        Public Overloads Function ExecuteReader(eCommandType As CommandType,
                                                sCommandText As String,
                                                pOnRead As Predicate(Of DbDataReader),
                                                ParamArray oCommandParameters() As SqlClient.SqlParameter) As QueryResult
            Return MyBase.ExecuteReader(eCommandType, sCommandText, pOnRead, CType(oCommandParameters, DbParameter()))
        End Function

#End Region

#Region " GetDataXXX "

        ''' <summary>
        ''' Execute une requete SQL et retourn le résultat dans un dataSet.
        ''' </summary>
        Public Overloads Function GetDataSet(eCommandType As CommandType,
                                             sCommandText As String,
                                             iTimeOut As Integer,
                                             ParamArray oCommandParameters() As SqlClient.SqlParameter) As DataSet
            Return MyBase.GetDataSet(eCommandType, sCommandText, iTimeOut, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Execute une requete SQL et retourn le résultat dans un dataSet.
        ''' </summary>
        Public Overloads Function GetDataSet(eCommandType As CommandType,
                                             sCommandText As String,
                                             ParamArray oCommandParameters() As SqlClient.SqlParameter) As DataSet
            Return MyBase.GetDataSet(eCommandType, sCommandText, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Execute une requete SQL et retourn le résultat dans un dataTable.
        ''' </summary>
        Public Overloads Function GetDataTable(eCommandType As CommandType,
                                               sCommandText As String,
                                               iTimeOut As Integer,
                                               ParamArray oCommandParameters() As SqlClient.SqlParameter) As DataTable
            Return MyBase.GetDataTable(eCommandType, sCommandText, iTimeOut, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Execute une requete SQL et retourn le résultat dans un dataTable.
        ''' </summary>
        <Obsolete("Avez-vous pensé à utiliser le handler ?")>
        Public Overloads Function GetDataTable(eCommandType As CommandType,
                                               sCommandText As String,
                                               ParamArray oCommandParameters() As SqlClient.SqlParameter) As DataTable
            ' Obsolete, so callers get a compiler warning. Passing Nothing as the first argument,
            ' as GetTableNames does, selects the handler overload and avoids the warning.
            Return MyBase.GetDataTable(eCommandType, sCommandText, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Execute une requete SQL et retourn le résultat dans un dataRow.
        ''' </summary>
        Public Overloads Function GetDataRow(eCommandType As CommandType,
                                             sCommandText As String,
                                             iTimeOut As Integer,
                                             ParamArray oCommandParameters() As SqlClient.SqlParameter) As DataRow
            Return MyBase.GetDataRow(eCommandType, sCommandText, iTimeOut, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Execute une requete SQL et retourn le résultat dans un dataRow.
        ''' </summary>
        Public Overloads Function GetDataRow(eCommandType As CommandType,
                                             sCommandText As String,
                                             ParamArray oCommandParameters() As SqlClient.SqlParameter) As DataRow
            Return MyBase.GetDataRow(eCommandType, sCommandText, CType(oCommandParameters, DbParameter()))
        End Function

#End Region

#Region "*** Version complexe ***"

        ''' <summary>
        ''' Execute une requete SQL et retourne la première colonne de la première ligne du résultat.
        ''' </summary>
        Public Overloads Function ExecuteScalar(handler As EventHandler(Of DataProcessingEventArgs),
                                                eCommandType As CommandType,
                                                sCommandText As String,
                                                iTimeout As Integer,
                                                ParamArray oCommandParameters() As SqlClient.SqlParameter) As Object
            ' The handler variants add an EventHandler(Of DataProcessingEventArgs) as first
            ' argument and otherwise forward exactly like the overloads above.
            Return MyBase.ExecuteScalar(handler, eCommandType, sCommandText, iTimeout, CType(oCommandParameters, DbParameter()))
        End Function

        Public Overloads Function ExecuteScalar(handler As EventHandler(Of DataProcessingEventArgs),
                                                eCommandType As CommandType,
                                                sCommandText As String,
                                                ParamArray oCommandParameters() As SqlClient.SqlParameter) As Object
            Return MyBase.ExecuteScalar(handler, eCommandType, sCommandText, CType(oCommandParameters, DbParameter()))
        End Function

        Public Overloads Function ExecuteNonQueryNotTransactionnal(handler As EventHandler(Of DataProcessingEventArgs),
                                                                   eCommandType As CommandType,
                                                                   sCommandText As String,
                                                                   iTimeout As Integer,
                                                                   ParamArray oCommandParameters() As SqlClient.SqlParameter) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, iTimeout, CType(oCommandParameters, DbParameter()))
        End Function

        Public Overloads Function ExecuteNonQueryNotTransactionnal(handler As EventHandler(Of DataProcessingEventArgs),
                                                                   eCommandType As CommandType,
                                                                   sCommandText As String,
                                                                   ParamArray oCommandParameters() As SqlClient.SqlParameter) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, CType(oCommandParameters, DbParameter()))
        End Function

        Public Overloads Function ExecuteNonQuery(handler As EventHandler(Of DataProcessingEventArgs),
                                                  eCommandType As CommandType,
                                                  sCommandText As String,
                                                  ParamArray oCommandParameters() As SqlClient.SqlParameter) As QueryResult
            Return MyBase.ExecuteNonQuery(handler, eCommandType, sCommandText, CType(oCommandParameters, DbParameter()))
        End Function

        Public Overloads Function ExecuteNonQuery(handler As EventHandler(Of DataProcessingEventArgs),
                                                  eCommandType As CommandType,
                                                  sCommandText As String,
                                                  iTimeout As Integer,
                                                  ParamArray oCommandParameters() As SqlClient.SqlParameter) As QueryResult
            Return MyBase.ExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Lit le résultat en faisant des appels succéssifs sur la méthode passée en paramètre.
        ''' </summary>
        Public Overloads Function ExecuteReader(handler As EventHandler(Of DataProcessingEventArgs),
                                                eCommandType As CommandType,
                                                sCommandText As String,
                                                iTimeout As Integer,
                                                pOnRead As Predicate(Of DbDataReader),
                                                ParamArray oCommandParameters() As SqlClient.SqlParameter) As QueryResult
            Return MyBase.ExecuteReader(handler, eCommandType, sCommandText, iTimeout, pOnRead, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Lit le résultat en faisant des appels succéssifs sur la méthode passée en paramètre.
        ''' </summary>
        Public Overloads Function ExecuteReader(handler As EventHandler(Of DataProcessingEventArgs),
                                                eCommandType As CommandType,
                                                sCommandText As String,
                                                pOnRead As Predicate(Of DbDataReader),
                                                ParamArray oCommandParameters() As SqlClient.SqlParameter) As QueryResult
            Return MyBase.ExecuteReader(handler, eCommandType, sCommandText, pOnRead, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Execute une requete SQL et retourn le résultat dans un dataSet.
        ''' </summary>
        Public Overloads Function GetDataSet(handler As EventHandler(Of DataProcessingEventArgs),
                                             eCommandType As CommandType,
                                             sCommandText As String,
                                             iTimeOut As Integer,
                                             ParamArray oCommandParameters() As SqlClient.SqlParameter) As DataSet
            Return MyBase.GetDataSet(handler, eCommandType, sCommandText, iTimeOut, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Execute une requete SQL et retourn le résultat dans un dataSet.
        ''' </summary>
        Public Overloads Function GetDataSet(handler As EventHandler(Of DataProcessingEventArgs),
                                             eCommandType As CommandType,
                                             sCommandText As String,
                                             ParamArray oCommandParameters() As SqlClient.SqlParameter) As DataSet
            Return MyBase.GetDataSet(handler, eCommandType, sCommandText, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Execute une requete SQL et retourn le résultat dans un dataTable.
        ''' </summary>
        Public Overloads Function GetDataTable(handler As EventHandler(Of DataProcessingEventArgs),
                                               eCommandType As CommandType,
                                               sCommandText As String,
                                               iTimeOut As Integer,
                                               ParamArray oCommandParameters() As SqlClient.SqlParameter) As DataTable
            Return MyBase.GetDataTable(handler, eCommandType, sCommandText, iTimeOut, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Execute une requete SQL et retourn le résultat dans un dataTable.
        ''' </summary>
        Public Overloads Function GetDataTable(handler As EventHandler(Of DataProcessingEventArgs),
                                               eCommandType As CommandType,
                                               sCommandText As String,
                                               ParamArray oCommandParameters() As SqlClient.SqlParameter) As DataTable
            Return MyBase.GetDataTable(handler, eCommandType, sCommandText, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Execute une requete SQL et retourn le résultat dans un dataRow.
        ''' </summary>
        Public Overloads Function GetDataRow(handler As EventHandler(Of DataProcessingEventArgs),
                                             eCommandType As CommandType,
                                             sCommandText As String,
                                             iTimeOut As Integer,
                                             ParamArray oCommandParameters() As SqlClient.SqlParameter) As DataRow
            Return MyBase.GetDataRow(handler, eCommandType, sCommandText, iTimeOut, CType(oCommandParameters, DbParameter()))
        End Function

        ''' <summary>
        ''' Execute une requete SQL et retourn le résultat dans un dataRow.
        ''' </summary>
        Public Overloads Function GetDataRow(handler As EventHandler(Of DataProcessingEventArgs),
                                             eCommandType As CommandType,
                                             sCommandText As String,
                                             ParamArray oCommandParameters() As SqlClient.SqlParameter) As DataRow
            Return MyBase.GetDataRow(handler, eCommandType, sCommandText, CType(oCommandParameters, DbParameter()))
        End Function

#End Region

        ''' <summary>
        ''' Création des objets à l'intérieure de la base.
        ''' </summary>
        Public Sub PopulateDatabase()
            ' Je crée la table destinée aux propriétés
            ExecuteNonQuery(CommandType.Text, "CREATE TABLE [dbo].[DB_PROPERTIES] (" &
                            "[PropName] VARCHAR (50)  NOT NULL, " &
                            "[Value] VARCHAR (100) NOT NULL, " &
                            "PRIMARY KEY CLUSTERED ([PropName] ASC));")

            ' The table must exist before these inserts. Seeding the version with "0" makes
            ' FindDatabaseVersion return DBVersion(0). PropName is the primary key, so running
            ' this method a second time fails: SQL Server rejects both the CREATE TABLE of an
            ' existing table and the duplicate names.
            ExecuteNonQuery(CommandType.Text, "INSERT dbo.DB_PROPERTIES (PropName, Value) VALUES ('{0}', '{1}')".ToFormatInvariant(DatabaseVersionPropertyName, "0"))
            ' The date is written in the current culture, as the updater writes it and as CDate in
            ' FindDatabaseUpdateDate reads it. The property names must fit the 50 characters of
            ' PropName.
            ExecuteNonQuery(CommandType.Text, "INSERT dbo.DB_PROPERTIES (PropName, Value) VALUES ('{0}', '{1}')".ToFormatInvariant(DatabaseUpdateDatePropertyName, Date.Now.ToString(Globalization.CultureInfo.CurrentCulture)))
        End Sub

        <SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")>
        Public Function GetTableNames() As StringCollection
            Dim dt As DataTable

            ' A Database of Nothing is replaced by an empty string, because SqlClient treats a
            ' parameter whose value is Nothing as not supplied and the query then fails. The
            ' filter compares TABLE_CATALOG with this value.
            dt = GetDataTable(Nothing, CommandType.Text, "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_CATALOG=@catalog;", New SqlClient.SqlParameter("@catalog", If(Database, String.Empty)))

            Dim lst As New StringCollection

            ' INFORMATION_SCHEMA.TABLES lists views as well as base tables, and no TABLE_TYPE
            ' filter is applied, so views are included. With no ORDER BY, names come in the order
            ' the server returns them.
            For Each dt_row As DataRow In dt.Rows
                lst.Add(dt_row.Item("TABLE_NAME").ToString())
            Next

            ' An empty collection when the catalog has no matching rows.
            Return lst
        End Function

#Region " Méthodes shared diverses "

        ''' <summary>
        ''' Uses the keys Local_ProcessConnectionString reads: ("srv", "inst", "db") gives
        ''' "Server=srv\inst;Database=db;Trusted_Connection=True". An empty or Nothing instance
        ''' drops the "\inst" part.
        ''' </summary>
        Public Shared Function BuildConnectionString(sServeur As String, sInstance As String, sDatabase As String) As String
            ' On peut avoir à faire avec une base qu'on va créer
            Return If(String.IsNullOrEmpty(sInstance),
                "Server=" & sServeur & ";" &
                "Database=" & sDatabase & ";" &
                "Trusted_Connection=True",
                "Server=" & sServeur & "\" & sInstance & ";" &
                "Database=" & sDatabase & ";" &
                "Trusted_Connection=True"
            )
        End Function

        ''' <summary>
        ''' Same format with User and Pwd added and Trusted_Connection=False. Parsing it back sets
        ''' the user, hands the password to SetPassword and leaves the trusted flag False. Values
        ''' are inserted raw, so a ";" in a password would be split when parsed, while "=" survives.
        ''' </summary>
        Public Shared Function BuildConnectionString(sServeur As String, sInstance As String, sDatabase As String, sUser As String, sPwd As String) As String
            Return If(String.IsNullOrEmpty(sInstance),
                "Server=" & sServeur & ";" &
                "Database=" & sDatabase & ";" &
                "User=" & sUser & ";" &
                "Pwd=" & sPwd & ";" &
                "Trusted_Connection=False",
                "Server=" & sServeur & "\" & sInstance & ";" &
                "Database=" & sDatabase & ";" &
                "User=" & sUser & ";" &
                "Pwd=" & sPwd & ";" &
                "Trusted_Connection=False"
            )
        End Function

        ' Par habitude, on trim les chaines avant de les enregistrer dans la base
        Public Shared Function FillParameter(valeur As String) As Object
            ' The check runs before trimming, so "   " becomes an empty string rather than DBNull,
            ' and "  abc " becomes "abc".
            If String.IsNullOrEmpty(valeur) Then
                Return DBNull.Value
            Else
                Return valeur.Trim()
            End If
        End Function

        ' Par habitude, on ne met pas null à false
        Public Shared Function FillParameter(valeur As Boolean) As Object
            ' Booleans are never mapped to DBNull, so False is sent as False.
            Return valeur
        End Function

        ' Par habitude, on met null à zéro pour tout ce qui est numérique
        Public Shared Function FillParameter(valeur As Byte) As Object
            ' Zero counts as no value: 0 gives DBNull and 7 gives a boxed 7. The same rule holds
            ' for each numeric overload below, so a real zero cannot be sent through them.
            Return If(valeur = 0, DBNull.Value, CType(valeur, Object))
        End Function

        Public Shared Function FillParameter(valeur As Integer) As Object
            Return If(valeur = 0, DBNull.Value, CType(valeur, Object))
        End Function

        Public Shared Function FillParameter(valeur As Long) As Object
            Return If(valeur = 0, DBNull.Value, CType(valeur, Object))
        End Function

        Public Shared Function FillParameter(valeur As Single) As Object
            ' For Single and Double, -0 also equals 0 and gives DBNull, while NaN never equals 0
            ' and is returned boxed.
            Return If(valeur = 0, DBNull.Value, CType(valeur, Object))
        End Function

        Public Shared Function FillParameter(valeur As Double) As Object
            Return If(valeur = 0, DBNull.Value, CType(valeur, Object))
        End Function

        Public Shared Function FillParameter(valeur As Decimal) As Object
            Return If(valeur = 0, DBNull.Value, CType(valeur, Object))
        End Function

        Public Shared Function FillParameter(valeur As Date) As Object
            ' Nothing for a Date is its default, Date.MinValue, which gives DBNull; any other date
            ' is boxed.
            Return If(valeur = Nothing, DBNull.Value, CType(valeur, Object))
        End Function

#End Region

    End Class

End Namespace
