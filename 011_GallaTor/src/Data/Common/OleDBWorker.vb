' Provides an abstract base for OLE DB database access on top of DBWorker, with its settings taken
' from a connection string. The constructor hands the string to the base and then splits it into
' provider, user, password and data source, keeping every other pair as a complement that
' BuildConnectionString can reassemble later. The base obtains its connection and data adapter
' through the two overridden hooks, which always create OleDb objects. The many wrapper overloads
' only narrow the parameter type to OleDbParameter and forward everything unchanged to the
' matching DBWorker method, with or without a timeout and with or without a
' DataProcessingEventArgs handler.
Option Explicit On
Option Strict On
Option Infer Off
Imports System.Data.OleDb
Imports System.Data.Common
Imports GallaTor.Common
Imports GallaTor.Data.Common

Namespace GallaTor.Data.Common
    ''' <summary>(Ré)-Travailler, modifier, compléter le code fourni en fonction des besoins</summary>
    Public MustInherit Class OleDBWorker
        Inherits DBWorker

#Region " Propriétés "
        ''' <summary>provider utilisé pour cette connexion</summary>
        Private _Provider As String

        ''' <summary>Si la chaîne de connexion comporte des paramètres supplémentaires</summary>
        Private _ComplementChaineConnexion As String
        ''' <summary>
        ''' Holds the "Data Source" value from the last parse, or an empty string when that key was
        ''' absent.
        ''' </summary>
        Private _DataSource As String
#End Region

        ''' <summary>
        ''' The constructor calls the private parser directly rather than the overridable
        ''' ProcessConnectionString, so the null-or-empty check in that override is not applied on
        ''' this path.
        ''' </summary>
        Protected Sub New(ByVal sChaineConnexion As String, ByVal sDatabaseName As String, ByVal schema As String)
            ' DatabaseTypeEnum.OleDB tells the base which kind of worker this is; the connection
            ' string, 60, the database name and the schema are passed to it as they are.
            MyBase.New(DatabaseTypeEnum.OleDB, sChaineConnexion, 60, sDatabaseName, schema)

            Local_ProcessConnectionString(sChaineConnexion)
        End Sub

        ''' <summary>
        ''' Reads each recognized key from the parsed dictionary and removes it, so only
        ''' unrecognized pairs are left for the complement. For example, if the dictionary holds
        ''' Provider=P, Data Source=f and Mode=Share, the result is _Provider "P", _DataSource "f"
        ''' and _ComplementChaineConnexion ";Mode=Share". Every field is assigned on every call,
        ''' including the empty-string defaults, so a new parse never keeps values from an earlier
        ''' one.
        ''' </summary>
        Private Sub Local_ProcessConnectionString(ByVal sChaineConnexion As String)
            '
            '~ Le code utilisé ici est local car la classe exécute les mêmes opérations aussi d'où l'optimisation
            '
            '
            Dim oConnectionStringDictionnaire As Dictionary(Of String, String) = sChaineConnexion.ParseConnectionString
            '
            '~ Définir le provider utilisé
            '
            If (oConnectionStringDictionnaire.ContainsKey("Provider")) Then
                ' The key is removed after it is read so that the loop at the end does not copy it
                ' into the complement as well.
                _Provider = oConnectionStringDictionnaire("Provider")
                oConnectionStringDictionnaire.Remove("Provider")
            Else
                ' An absent Provider is stored as an empty string, not Nothing, so callers of
                ' Provider never receive a null reference from this path.
                _Provider = ""
            End If
            '
            '~ Définir le nom de l'utilisateur (ACCDB?)
            '
            If (oConnectionStringDictionnaire.ContainsKey("User")) Then
                ' The user is pushed to the base through SetUser rather than kept in a field of
                ' this class.
                SetUser(oConnectionStringDictionnaire("User"))
                oConnectionStringDictionnaire.Remove("User")
            Else
                ' The user is reset to empty first so that a reparse without any user key clears
                ' the user from the previous string.
                SetUser("")
            End If
            ' "User Id" is tested after "User", so when both keys are present the "User Id" value
            ' wins. When only "User Id" is present, it replaces the empty default set just above.
            If (oConnectionStringDictionnaire.ContainsKey("User Id")) Then
                SetUser(oConnectionStringDictionnaire("User Id"))
                oConnectionStringDictionnaire.Remove("User Id")
            End If
            '
            '~ Définir le Mot de Passe (ACCDB?)
            '
            If (oConnectionStringDictionnaire.ContainsKey("Pwd")) Then
                ' The password is passed to the base through SetPassword, in the same way as the
                ' user.
                SetPassword(oConnectionStringDictionnaire("Pwd"))
                oConnectionStringDictionnaire.Remove("Pwd")
            Else
                ' The password is reset to empty when "Pwd" is missing, so a reparse does not keep
                ' an old password.
                SetPassword("")
            End If
            ' "Password" is tested after "Pwd" and therefore overrides it when both keys appear.
            If (oConnectionStringDictionnaire.ContainsKey("Password")) Then
                SetPassword(oConnectionStringDictionnaire("Password"))
                oConnectionStringDictionnaire.Remove("Password")
            End If
            '
            '~ Définir le DataSource utilisé
            '
            If (oConnectionStringDictionnaire.ContainsKey("Data Source")) Then
                ' This value is exposed through DataSource and is the second argument that
                ' BuildConnectionString expects.
                _DataSource = oConnectionStringDictionnaire("Data Source")
                oConnectionStringDictionnaire.Remove("Data Source")
            Else
                ' A missing Data Source becomes an empty string, the same convention used for
                ' Provider.
                _DataSource = ""
            End If
            '
            '~ les autres attributs de la connection string
            '
            Dim sbComplement As New System.Text.StringBuilder
            ' Each remaining pair is written as ";key=value", so a non-empty complement always
            ' starts with ';' and an empty dictionary gives an empty string. Credentials were
            ' removed earlier, so they never appear in the complement.
            For Each oCouple As KeyValuePair(Of String, String) In oConnectionStringDictionnaire
                sbComplement.Append(";" & oCouple.Key & "=" & oCouple.Value)
            Next
            ' The leading ';' lets BuildConnectionString append the complement directly after the
            ' Data Source value without adding a separator.
            _ComplementChaineConnexion = sbComplement.ToString
        End Sub

        ''' <summary>
        ''' Reparsing through this override rejects both Nothing and the empty string, each with
        ''' ArgumentNullException, before any field is touched.
        ''' </summary>
        Protected Overrides Sub ProcessConnectionString(ByVal sChaineConnexion As String)
            If (String.IsNullOrEmpty(sChaineConnexion)) Then Throw New ArgumentNullException("sChaineConnexion")

            Local_ProcessConnectionString(sChaineConnexion)
        End Sub

#Region "Spécifique à Access JetEngine ou à Excel"
        ''' <summary>
        ''' NotOverridable prevents subclasses from replacing the connection type. The connection is
        ''' built from the string carried by the event argument, not from the parsed fields.
        ''' </summary>
        Protected NotOverridable Overrides Sub OnDBConnectionNeeded(ByVal e As DBConnectionInitializationEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            '
            '~ Définir la connexion OleDbConnection
            '
            e.Connection = New OleDbConnection(e.ConnectionString)
        End Sub

        ''' <summary>
        ''' The adapter is created without any command; the hook only supplies an OleDb-typed
        ''' instance to the base.
        ''' </summary>
        Protected NotOverridable Overrides Sub OnDBDataAdapterNeeded(ByVal e As DBDataAdapterInitializationEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            '
            '~ Définir l'adaptateur OleDb
            '
            e.DataAdapter = New OleDbDataAdapter
        End Sub
#End Region

#Region "Propriétés"
        ''' <summary>retourne la connexion utilisé par cette database</summary>
        Public ReadOnly Property Connexion() As OleDbConnection
            Get
                ' Each read of this property creates a new, unopened OleDbConnection from
                ' ChaineConnexion. Two reads give two distinct objects, and the caller owns and
                ' must dispose each one.
                Return New OleDbConnection(ChaineConnexion)
            End Get
        End Property

        ''' <summary>
        ''' Returns the provider found at the last parse, or an empty string.
        ''' </summary>
        Public ReadOnly Property Provider() As String
            Get
                Return _Provider
            End Get
        End Property

        ''' <summary>chaîne de connexion complémentaire</summary>
        Public ReadOnly Property ComplementChaineConnexion() As String
            Get
                ' Either empty or a sequence of ";key=value" pairs, ready to be passed as the last
                ' argument of BuildConnectionString.
                Return _ComplementChaineConnexion
            End Get
        End Property

        Public ReadOnly Property DataSource() As String
            Get
                ' Returns the data source found at the last parse, or an empty string.
                Return _DataSource
            End Get
        End Property
#End Region

#Region " Wrappers : résplacement de paramètre (ou encapsulation) pour autocomplétion "
        ''' <summary>
        ''' Typing the ParamArray as OleDbParameter lets callers pass OleDb parameters with
        ''' provider-specific completion. The array is forwarded as it is, with the explicit
        ''' timeout, to the base ExecuteScalar.
        ''' </summary>
        Public Function ExecuteScalar(ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal iTimeout As Integer, _
                                      ByVal ParamArray oCommandParameters() As OleDbParameter _
                                     ) As Object
            Return MyBase.ExecuteScalar(eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        ''' <summary>
        ''' This overload omits the timeout, so the base overload without a timeout decides which
        ''' value is used.
        ''' </summary>
        Public Function ExecuteScalar(ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal ParamArray oCommandParameters() As OleDbParameter _
                                     ) As Object
            Return MyBase.ExecuteScalar(eCommandType, sCommandText, oCommandParameters)
        End Function

        ''' <summary>
        ''' This forwards to the base non-transactional execution and returns the QueryResult
        ''' produced by the base unchanged.
        ''' </summary>
        Public Function ExecuteNonQueryNotTransactionnal(ByVal eCommandType As CommandType, _
                                                         ByVal sCommandText As String, _
                                                         ByVal ParamArray oCommandParameters() As OleDbParameter _
                                                        ) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Function ExecuteNonQueryNotTransactionnal(ByVal eCommandType As CommandType, _
                                                         ByVal sCommandText As String, _
                                                         ByVal iTimeout As Integer, _
                                                         ByVal ParamArray oCommandParameters() As OleDbParameter _
                                                        ) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function


        ''' <summary>
        ''' Unlike the NotTransactionnal variants above, this forwards to the base ExecuteNonQuery;
        ''' any difference in transaction handling lies in the base.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal eCommandType As CommandType, _
                                        ByVal sCommandText As String, _
                                        ByVal ParamArray oCommandParameters() As OleDbParameter _
                                       ) As QueryResult
            Return MyBase.ExecuteNonQuery(eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Function ExecuteNonQuery(ByVal eCommandType As CommandType, _
                                        ByVal sCommandText As String, _
                                        ByVal iTimeout As Integer, _
                                        ByVal ParamArray oCommandParameters() As OleDbParameter _
                                       ) As QueryResult
            Return MyBase.ExecuteNonQuery(eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function


        ''' <summary>
        ''' The pOnRead predicate is passed straight through to the base, which decides when it is
        ''' called and how its return value is used.
        ''' </summary>
        Public Function ExecuteReader(ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal iTimeout As Integer, _
                                      ByVal pOnRead As Predicate(Of DbDataReader), _
                                      ByVal ParamArray oCommandParameters() As OleDbParameter _
                                     ) As QueryResult
            Return MyBase.ExecuteReader(eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters)
        End Function

        Public Function ExecuteReader(ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal pOnRead As Predicate(Of DbDataReader), _
                                      ByVal ParamArray oCommandParameters() As OleDbParameter _
                                     ) As QueryResult
            Return MyBase.ExecuteReader(eCommandType, sCommandText, pOnRead, oCommandParameters)
        End Function


        ''' <summary>
        ''' This returns the DataSet built by the base for the command and parameters.
        ''' </summary>
        Public Function GetDataSet(ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal iTimeOut As Integer, _
                                   ByVal ParamArray oCommandParameters() As OleDbParameter _
                                  ) As DataSet
            Return MyBase.GetDataSet(eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Function GetDataSet(ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal ParamArray oCommandParameters() As OleDbParameter _
                                  ) As DataSet
            Return MyBase.GetDataSet(eCommandType, sCommandText, oCommandParameters)
        End Function


        Public Function GetDataTable(ByVal eCommandType As CommandType, _
                                     ByVal sCommandText As String, _
                                     ByVal iTimeOut As Integer, _
                                     ByVal ParamArray oCommandParameters() As OleDbParameter _
                                    ) As DataTable
            Return MyBase.GetDataTable(eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        ''' <summary>
        ''' The Obsolete attribute makes every call to this overload raise a compile-time warning
        ''' that steers callers toward the overload taking a handler. The call still works the same
        ''' way as the others.
        ''' </summary>
        <Obsolete("Avez-vous pensé à utiliser le handler ?")> _
        Public Function GetDataTable(ByVal eCommandType As CommandType, _
                                     ByVal sCommandText As String, _
                                     ByVal ParamArray oCommandParameters() As OleDbParameter _
                                    ) As DataTable
            Return MyBase.GetDataTable(eCommandType, sCommandText, oCommandParameters)
        End Function

        ''' <summary>
        ''' This returns the DataRow the base extracts from the command result; how an empty result
        ''' is handled depends on the base.
        ''' </summary>
        Public Function GetDataRow(ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal iTimeOut As Integer, _
                                   ByVal ParamArray oCommandParameters() As OleDbParameter _
                                  ) As DataRow
            Return MyBase.GetDataRow(eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Function GetDataRow(ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal ParamArray oCommandParameters() As OleDbParameter _
                                  ) As DataRow
            Return MyBase.GetDataRow(eCommandType, sCommandText, oCommandParameters)
        End Function

#Region " EventHandler<DataProcessingEventArgs> as first parmaeter "
        ''' <summary>
        ''' Overloads in this region put the DataProcessingEventArgs handler first and forward it
        ''' unchanged as the first argument of the base method.
        ''' </summary>
        Public Function ExecuteScalar(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                      ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal iTimeout As Integer, _
                                      ByVal ParamArray oCommandParameters() As OleDbParameter _
                                     ) As Object
            Return MyBase.ExecuteScalar(handler, eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        Public Function ExecuteScalar(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                      ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal ParamArray oCommandParameters() As OleDbParameter _
                                     ) As Object
            Return MyBase.ExecuteScalar(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        ''' <summary>
        ''' Same forwarding as the non-transactional overload without a handler, with the handler
        ''' added in front.
        ''' </summary>
        Public Function ExecuteNonQueryNotTransactionnal(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                                         ByVal eCommandType As CommandType, _
                                                         ByVal sCommandText As String, _
                                                         ByVal ParamArray oCommandParameters() As OleDbParameter _
                                                        ) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Function ExecuteNonQueryNotTransactionnal(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                                         ByVal eCommandType As CommandType, _
                                                         ByVal sCommandText As String, _
                                                         ByVal iTimeout As Integer, _
                                                         ByVal ParamArray oCommandParameters() As OleDbParameter _
                                                        ) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        Public Function ExecuteNonQuery(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                        ByVal eCommandType As CommandType, _
                                        ByVal sCommandText As String, _
                                        ByVal ParamArray oCommandParameters() As OleDbParameter _
                                       ) As QueryResult
            Return MyBase.ExecuteNonQuery(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Function ExecuteNonQuery(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                        ByVal eCommandType As CommandType, _
                                        ByVal sCommandText As String, _
                                        ByVal iTimeout As Integer, _
                                        ByVal ParamArray oCommandParameters() As OleDbParameter _
                                       ) As QueryResult
            Return MyBase.ExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        ''' <summary>
        ''' Here the handler and pOnRead both reach the base ExecuteReader; this wrapper does not
        ''' combine or check them.
        ''' </summary>
        Public Function ExecuteReader(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                      ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal iTimeout As Integer, _
                                      ByVal pOnRead As Predicate(Of DbDataReader), _
                                      ByVal ParamArray oCommandParameters() As OleDbParameter _
                                     ) As QueryResult
            Return MyBase.ExecuteReader(handler, eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters)
        End Function

        Public Function ExecuteReader(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                      ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal pOnRead As Predicate(Of DbDataReader), _
                                      ByVal ParamArray oCommandParameters() As OleDbParameter _
                                     ) As QueryResult
            Return MyBase.ExecuteReader(handler, eCommandType, sCommandText, pOnRead, oCommandParameters)
        End Function

        Public Function GetDataSet(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                   ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal iTimeOut As Integer, _
                                   ByVal ParamArray oCommandParameters() As OleDbParameter _
                                  ) As DataSet
            Return MyBase.GetDataSet(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Function GetDataSet(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                   ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal ParamArray oCommandParameters() As OleDbParameter _
                                  ) As DataSet
            Return MyBase.GetDataSet(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        ''' <summary>
        ''' This is the handler-based counterpart that the Obsolete attribute on the overload
        ''' without a handler points to.
        ''' </summary>
        Public Function GetDataTable(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                     ByVal eCommandType As CommandType, _
                                     ByVal sCommandText As String, _
                                     ByVal iTimeOut As Integer, _
                                     ByVal ParamArray oCommandParameters() As OleDbParameter _
                                    ) As DataTable
            Return MyBase.GetDataTable(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Function GetDataTable(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                     ByVal eCommandType As CommandType, _
                                     ByVal sCommandText As String, _
                                     ByVal ParamArray oCommandParameters() As OleDbParameter _
                                    ) As DataTable
            Return MyBase.GetDataTable(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Function GetDataRow(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                   ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal iTimeOut As Integer, _
                                   ByVal ParamArray oCommandParameters() As OleDbParameter _
                                  ) As DataRow
            Return MyBase.GetDataRow(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Function GetDataRow(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                   ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal ParamArray oCommandParameters() As OleDbParameter _
                                  ) As DataRow
            Return MyBase.GetDataRow(handler, eCommandType, sCommandText, oCommandParameters)
        End Function
#End Region
#End Region

        ''' <summary>
        ''' Builds the inverse of the parse for strings without credentials. The complement must be
        ''' empty or start with ';', which is what ComplementChaineConnexion provides.
        ''' </summary>
        Public Shared Function BuildConnectionString(ByVal sProvider As String, _
                                                     ByVal sDataSource As String, _
                                                     ByVal sComplementChaineConnexion As String _
                                                    ) As String
            ' For example, "P", "f" and ";Mode=Share" give "Provider=P;Data Source=f;Mode=Share";
            ' an empty complement gives "Provider=P;Data Source=f".
            Return $"Provider={sProvider};Data Source={sDataSource}{sComplementChaineConnexion}"
        End Function


        ''' <summary>
        ''' Use this overload when credentials are needed, because the parse removes User and Pwd
        ''' from the complement and the three-argument overload would drop them.
        ''' </summary>
        Public Shared Function BuildConnectionString(ByVal sProvider As String, _
                                                     ByVal sDataSource As String, _
                                                     ByVal sComplementChaineConnexion As String, _
                                                     ByVal sUser As String, _
                                                     ByVal sPwd As String _
                                                    ) As String
            ' The credentials are written under the keys "User" and "Pwd", which
            ' Local_ProcessConnectionString reads back. For example, "P", "f", ";Mode=Share", "u"
            ' and "x" give "Provider=P;Data Source=f;User=u;Pwd=x;Mode=Share".
            Return $"Provider={sProvider};Data Source={sDataSource};User={sUser};Pwd={sPwd}{sComplementChaineConnexion}"
        End Function
    End Class
End Namespace
