Option Explicit On
Option Strict On
Option Infer Off
Imports System.Data.SqlClient
Imports System.Data.Common
Imports GallaTor.Common
Imports GallaTor.Data.Common

Namespace GallaTor.Data.SqlServer
    ''' <summary>
    ''' (Ré)-Travailler, modifier, compléter le code fourni en fonction des besoins
    ''' </summary>
    <DebuggerStepThrough()> _
    Public MustInherit Class SqlServerWorker
        Inherits GallaTor.Data.Common.DBWorker

#Region "Propriétés"
        ''' <summary>stocke le nom ou l'adresse IP du serveur de BD</summary>
        Private _Serveur As String

        ''' <summary>Instance de SqlServer (si la connexion est effectuée
        ''' en mode local avec une connexion approuvée : $"{Serveur}\SQLEXPRESS" fonctionne
        ''' mais aussi $"{Serveur}" indifféremment. Les behaviorals charts
        ''' sont quand à eux enregistrés sous $"{Serveur}\SQLEXPRESS".SQL</summary>
        Private _Instance As String

        ''' <summary>stocke le nom de la database (catalogue)</summary>
        Private _Database As String

        ''' <summary>indique si l'on se connecte en utilisant une approbation utilisateur</summary>
        ''' <remarks>si = True alors seul DOMAINE\USER a les droitsen BD</remarks>
        Private _TrustedCnx As Boolean

        ''' <summary>dans le cas oü l'on a affaire à une database contenue dans un fichier ou 
        ''' que l'on cherche à créer une database on utilise ce champ</summary>
        Private _AttachDbFileName As String
#End Region

        ''' <summary>
        ''' The constructor calls the private Local_ProcessConnectionString rather than the
        ''' overridable ProcessConnectionString. Parsing during construction therefore never
        ''' dispatches to an override in a derived class whose own constructor has not run yet.
        ''' </summary>
        Protected Sub New(ByVal sChaineConnexion As String, ByVal sDatabaseName As String, ByVal schema As String)
            MyBase.New(DatabaseTypeEnum.SqlServer, sChaineConnexion, 60, sDatabaseName, schema)
            '
            '~ Charger les différentes caractéristiques de cette database
            '
            Local_ProcessConnectionString(sChaineConnexion)
        End Sub

        ''' <summary>
        ''' Splits the string on ';' and then each segment on its first '=', matching the key text
        ''' exactly as written. The base parse runs first and this class then fills its own
        ''' fields. Unknown keys are ignored. A trailing ';' leaves an empty segment that matches no
        ''' key. A field whose key is absent keeps the value it already had, so reparsing a shorter
        ''' string does not clear it.
        ''' </summary>
        Private Sub Local_ProcessConnectionString(ByVal sChaineConnexion As String)
            '
            '~ Le code utilisé ici est local car la classe exécute les mêmes opérations aussi d'où l'optimisation
            '
            MyBase.ProcessConnectionString(sChaineConnexion)

            ' Server=<serveur>\SQLEXPRESS;Database=<database>;Trusted_Connection=True;
            Dim aAttributes() As String = sChaineConnexion.Split(";".ToCharArray)
            ' The user is collected during the loop and applied only after it. That way SetUser
            ' sees the final Trusted_Connection value whatever order the keys come in:
            ' "User=u;Trusted_Connection=False" and "Trusted_Connection=False;User=u" give the
            ' same result. When no User key is present, an empty name is passed.
            Dim sUser As String = ""
            For i As Integer = 0 To aAttributes.Length - 1
                Dim aKeyVal() As String = aAttributes(i).Split("=".ToCharArray, 2)
                Select Case aKeyVal(0)
                    Case "Server"
                        ' Only a value with exactly one backslash sets an instance.
                        ' "srv\SQLEXPRESS" gives server "srv" and instance "SQLEXPRESS". "srv"
                        ' gives an empty instance.
                        Dim s() As String = aKeyVal(1).Split("\".ToCharArray)
                        _Serveur = s(0)
                        _Instance = (If(s.Length = 2, s(1), String.Empty))

                    Case "Database"
                        _Database = aKeyVal(1)

                    Case "Trusted_Connection"
                        Select Case aKeyVal(1).ToUpperInvariant()
                            Case "TRUE", "YES", "SSPI" : _TrustedCnx = True
                            Case "FALSE", "NO" : _TrustedCnx = False
                            ' Any other value goes through CBool, so "1" and "0" are accepted as
                            ' well. Text that CBool cannot convert raises InvalidCastException and
                            ' ends the parse at this key.
                            Case Else : _TrustedCnx = CBool(aKeyVal(1))
                        End Select

                    Case "User"
                        sUser = aKeyVal(1)

                    Case "Pwd"
                        ' The password is stored as soon as it is read. Without a Pwd key the
                        ' password already held is left as it is.
                        SetPassword(aKeyVal(1))

                    Case "AttachDbFilename" : _AttachDbFileName = aKeyVal(1)
                End Select
            Next
            '
            '~ Définir l'utilisateur courant
            '
            SetUser(sUser, _TrustedCnx)
        End Sub

        ''' <summary>
        ''' Entry point for supplying a new connection string after construction. Both Nothing and
        ''' "" raise ArgumentNullException before any field is changed.
        ''' </summary>
        Protected Overrides Sub ProcessConnectionString(ByVal sChaineConnexion As String)
            If (String.IsNullOrEmpty(sChaineConnexion)) Then Throw New ArgumentNullException("sChaineConnexion")

            Local_ProcessConnectionString(sChaineConnexion)
        End Sub

#Region "Spécifique à Microsoft SQL Server v2000/2005"
        ''' <summary>
        ''' Sealed so that every derived worker gets a SqlConnection. The connection is built from
        ''' the string carried by e, not from the fields parsed here.
        ''' </summary>
        Protected NotOverridable Overrides Sub OnDBConnectionNeeded(ByVal e As DBConnectionInitializationEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            '
            '~ Définir la connexion sous Microsoft SQL Server
            '
            e.Connection = New SqlConnection(e.ConnectionString)
        End Sub

        ''' <summary>
        ''' Sealed for the same reason. The adapter is created with no command set.
        ''' </summary>
        Protected NotOverridable Overrides Sub OnDBDataAdapterNeeded(ByVal e As DBDataAdapterInitializationEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            '
            '~ Définir l'adaptateur sous Microsoft SQL Server
            '
            e.DataAdapter = New SqlDataAdapter
        End Sub
#End Region

#Region "Sql Server Version & database version"
        ''' <summary>
        ''' The schema version is kept as a database-level extended property (class 0). When the
        ''' scalar is Nothing, the property has not been written yet and the default version is
        ''' returned. A stored value must convert with CInt, for example 3 or "3".
        ''' </summary>
        Protected Overrides Function FindDatabaseVersion() As DBVersion
            '
            '~ Les objets ayant été étendus dont généralement des procédures stockées, on utilise ici ces dernières
            '  pour déterminer la version de la database. Seuls les objets ayant la version maximum sont supprimés
            '  et re-créés lors de la mise à jour.
            '
            Dim oVersion As Object = ExecuteScalar(CommandType.Text, $"SELECT value FROM sys.extended_properties WHERE ((name='{DatabaseVersionPropertyName}') and (class=0) and (class_desc='DATABASE'))")
            If (oVersion IsNot Nothing) Then
                Return New DBVersion(CInt(oVersion))
            End If

            '
            '~ Aucun objet n'a encore été étendu, on retourne la version par défaut
            '
            Dim vVersion As New Version()
            ' New Version() is 0.0, the version reported for a database that was never stamped.
            Return New DBVersion(vVersion)
        End Function

        ''' <summary>
        ''' Same lookup as FindDatabaseVersion, keyed on DatabaseUpdateDatePropertyName instead.
        ''' </summary>
        Protected Overrides Function FindDatabaseUpdateDate() As Date
            '
            '~ Les objets ayant été étendus dont généralement des procédures stockées, on utilise ici ces dernières
            '  pour déterminer la version de la database. Seuls les objets ayant la version maximum sont supprimés
            '  et re-créés lors de la mise à jour.
            '
            Dim oDate As Object = ExecuteScalar(CommandType.Text, $"SELECT value FROM sys.extended_properties WHERE ((name='{DatabaseUpdateDatePropertyName}') and (class=0) and (class_desc='DATABASE'))")
            ' When the property is missing, Nothing becomes Date's default value, Date.MinValue.
            ' FillParameter(Date) maps that same value to DBNull.Value. A stored value must
            ' convert with CDate.
            Return If(oDate Is Nothing, Nothing, CDate(oDate))
        End Function
#End Region

#Region "Propriétés"
        ''' <summary>
        ''' Host part of the Server value only, without the instance.
        ''' </summary>
        Public ReadOnly Property Serveur() As String
            Get
                Return _Serveur
            End Get
        End Property

        ''' <summary>
        ''' Empty when the Server value had no backslash or more than one.
        ''' </summary>
        Public ReadOnly Property InstanceSqlServer() As String
            Get
                Return _Instance
            End Get
        End Property

        Public ReadOnly Property Database() As String
            Get
                Return _Database
            End Get
        End Property

        ''' <summary>
        ''' retourne le nom de domaine de l'utilisateur courant
        ''' </summary>
        ''' <remarks>
        '''     Attention, la propriété ne 
        '''     fonctionne que si Trusted_Connection=True. Dans le cas contraire seul le compte UserDB
        '''     a les droits d'accès à la base de données. Ce compte a, dans ce cas un nom de la forme
        '''     USR_####</remarks>
        Public ReadOnly Property UserDomaine() As String
            Get
                Dim s As String() = My.User.CurrentPrincipal.Identity.Name.Split("\".ToCharArray)
                ' Without a trusted connection only the SQL login has rights, so the domain is
                ' irrelevant and an empty string is returned.
                Return (If(_TrustedCnx, s(0), String.Empty))
            End Get
        End Property

        ''' <summary>
        ''' indique si l'on utilise une connexion approuvée (transparente via SQL Server)
        ''' </summary>
        ''' <remarks>
        ''' - suivant la valeur de cette propriété l'UserDomaine peut avoir 2 significations
        ''' - dans le cas ou TrustedConnection = True, seuls les utilisateurs du domaine ont
        '''     le droit (et ce de manière transparente) de se connecter à SQL Server
        ''' - si TrustedConnection = False, seul le compte UserDb a accès
        '''         à SQL Server</remarks>
        Public ReadOnly Property TrustedConnection() As Boolean
            Get
                Return _TrustedCnx
            End Get
        End Property

        ''' <summary>
        ''' Nothing until an AttachDbFilename key has been parsed.
        ''' </summary>
        Public ReadOnly Property AttachDatabaseFileName() As String
            Get
                Return _AttachDbFileName
            End Get
        End Property
#End Region


#Region " Wrappers : résplacement de paramètre (ou encapsulation) pour autocomplétion "
        ''' <summary>
        ''' These overloads only narrow the parameter type to SqlParameter and forward to the base.
        ''' Timeouts, transactions and error handling are whatever the base does. With ParamArray a
        ''' caller may pass no parameters at all, which gives an empty array.
        ''' </summary>
        Public Function ExecuteScalar(ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal iTimeout As Integer, _
                                      ByVal ParamArray oCommandParameters() As SqlParameter _
                                     ) As Object
            Return MyBase.ExecuteScalar(eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        Public Function ExecuteScalar(ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal ParamArray oCommandParameters() As SqlParameter _
                                     ) As Object
            Return MyBase.ExecuteScalar(eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Function ExecuteNonQueryNotTransactionnal(ByVal eCommandType As CommandType, _
                                                         ByVal sCommandText As String, _
                                                         ByVal iTimeout As Integer, _
                                                         ByVal ParamArray oCommandParameters() As SqlParameter _
                                                        ) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function


        Public Function ExecuteNonQueryNotTransactionnal(ByVal eCommandType As CommandType, _
                                                         ByVal sCommandText As String, _
                                                         ByVal ParamArray oCommandParameters() As SqlParameter _
                                                        ) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, oCommandParameters)
        End Function


        Public Function ExecuteNonQuery(ByVal eCommandType As CommandType, _
                                        ByVal sCommandText As String, _
                                        ByVal ParamArray oCommandParameters() As SqlParameter _
                                       ) As QueryResult
            Return MyBase.ExecuteNonQuery(eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Function ExecuteNonQuery(ByVal eCommandType As CommandType, _
                                        ByVal sCommandText As String, _
                                        ByVal iTimeout As Integer, _
                                        ByVal ParamArray oCommandParameters() As SqlParameter _
                                       ) As QueryResult
            Return MyBase.ExecuteNonQuery(eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function


        Public Function ExecuteReader(ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal iTimeout As Integer, _
                                      ByVal pOnRead As Predicate(Of DbDataReader), _
                                      ByVal ParamArray oCommandParameters() As SqlParameter _
                                     ) As QueryResult
            Return MyBase.ExecuteReader(eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters)
        End Function

        Public Function ExecuteReader(ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal pOnRead As Predicate(Of DbDataReader), _
                                      ByVal ParamArray oCommandParameters() As SqlParameter _
                                     ) As QueryResult
            Return MyBase.ExecuteReader(eCommandType, sCommandText, pOnRead, oCommandParameters)
        End Function


        Public Function GetDataSet(ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal iTimeOut As Integer, _
                                   ByVal ParamArray oCommandParameters() As SqlParameter _
                                  ) As DataSet
            Return MyBase.GetDataSet(eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Function GetDataSet(ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal ParamArray oCommandParameters() As SqlParameter _
                                  ) As DataSet
            Return MyBase.GetDataSet(eCommandType, sCommandText, oCommandParameters)
        End Function


        Public Function GetDataTable(ByVal eCommandType As CommandType, _
                                     ByVal sCommandText As String, _
                                     ByVal iTimeOut As Integer, _
                                     ByVal ParamArray oCommandParameters() As SqlParameter _
                                    ) As DataTable
            Return MyBase.GetDataTable(eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        ''' <summary>
        ''' Marked Obsolete so that calls to this overload raise a compiler warning. It still
        ''' forwards unchanged.
        ''' </summary>
        <Obsolete("Avez-vous pensé à utiliser le handler ?")> _
        Public Function GetDataTable(ByVal eCommandType As CommandType, _
                                     ByVal sCommandText As String, _
                                     ByVal ParamArray oCommandParameters() As SqlParameter _
                                    ) As DataTable
            Return MyBase.GetDataTable(eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Function GetDataRow(ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal iTimeOut As Integer, _
                                   ByVal ParamArray oCommandParameters() As SqlParameter _
                                  ) As DataRow
            Return MyBase.GetDataRow(eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Function GetDataRow(ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal ParamArray oCommandParameters() As SqlParameter _
                                  ) As DataRow
            Return MyBase.GetDataRow(eCommandType, sCommandText, oCommandParameters)
        End Function

#Region " EventHandler<DataProcessingEventArgs> as first parmaeter "
        ''' <summary>
        ''' Same forwarding, with a DataProcessingEventArgs handler first. The handler is passed to
        ''' the base as received.
        ''' </summary>
        Public Function ExecuteScalar(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                      ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal iTimeout As Integer, _
                                      ByVal ParamArray oCommandParameters() As SqlParameter _
                                     ) As Object
            Return MyBase.ExecuteScalar(handler, eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        Public Function ExecuteScalar(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                      ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal ParamArray oCommandParameters() As SqlParameter _
                                     ) As Object
            Return MyBase.ExecuteScalar(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Function ExecuteNonQueryNotTransactionnal(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                                         ByVal eCommandType As CommandType, _
                                                         ByVal sCommandText As String, _
                                                         ByVal iTimeout As Integer, _
                                                         ByVal ParamArray oCommandParameters() As SqlParameter _
                                                        ) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function


        Public Function ExecuteNonQueryNotTransactionnal(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                                         ByVal eCommandType As CommandType, _
                                                         ByVal sCommandText As String, _
                                                         ByVal ParamArray oCommandParameters() As SqlParameter _
                                                        ) As QueryResult
            Return MyBase.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, oCommandParameters)
        End Function


        Public Function ExecuteNonQuery(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                        ByVal eCommandType As CommandType, _
                                        ByVal sCommandText As String, _
                                        ByVal ParamArray oCommandParameters() As SqlParameter _
                                       ) As QueryResult
            Return MyBase.ExecuteNonQuery(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Function ExecuteNonQuery(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                        ByVal eCommandType As CommandType, _
                                        ByVal sCommandText As String, _
                                        ByVal iTimeout As Integer, _
                                        ByVal ParamArray oCommandParameters() As SqlParameter _
                                       ) As QueryResult
            Return MyBase.ExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function


        Public Function ExecuteReader(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                      ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal iTimeout As Integer, _
                                      ByVal pOnRead As Predicate(Of DbDataReader), _
                                      ByVal ParamArray oCommandParameters() As SqlParameter _
                                     ) As QueryResult
            Return MyBase.ExecuteReader(handler, eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters)
        End Function

        Public Function ExecuteReader(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                      ByVal eCommandType As CommandType, _
                                      ByVal sCommandText As String, _
                                      ByVal pOnRead As Predicate(Of DbDataReader), _
                                      ByVal ParamArray oCommandParameters() As SqlParameter _
                                     ) As QueryResult
            Return MyBase.ExecuteReader(handler, eCommandType, sCommandText, pOnRead, oCommandParameters)
        End Function


        Public Function GetDataSet(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                   ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal iTimeOut As Integer, _
                                   ByVal ParamArray oCommandParameters() As SqlParameter _
                                  ) As DataSet
            Return MyBase.GetDataSet(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Function GetDataSet(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                   ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal ParamArray oCommandParameters() As SqlParameter _
                                  ) As DataSet
            Return MyBase.GetDataSet(handler, eCommandType, sCommandText, oCommandParameters)
        End Function


        Public Function GetDataTable(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                     ByVal eCommandType As CommandType, _
                                     ByVal sCommandText As String, _
                                     ByVal iTimeOut As Integer, _
                                     ByVal ParamArray oCommandParameters() As SqlParameter _
                                    ) As DataTable
            Return MyBase.GetDataTable(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Function GetDataTable(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                     ByVal eCommandType As CommandType, _
                                     ByVal sCommandText As String, _
                                     ByVal ParamArray oCommandParameters() As SqlParameter _
                                    ) As DataTable
            Return MyBase.GetDataTable(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        Public Function GetDataRow(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                   ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal iTimeOut As Integer, _
                                   ByVal ParamArray oCommandParameters() As SqlParameter _
                                  ) As DataRow
            Return MyBase.GetDataRow(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters)
        End Function

        Public Function GetDataRow(ByVal handler As EventHandler(Of DataProcessingEventArgs), _
                                   ByVal eCommandType As CommandType, _
                                   ByVal sCommandText As String, _
                                   ByVal ParamArray oCommandParameters() As SqlParameter _
                                  ) As DataRow
            Return MyBase.GetDataRow(handler, eCommandType, sCommandText, oCommandParameters)
        End Function
#End Region
#End Region

        ''' <summary>
        ''' Produces exactly the keys Local_ProcessConnectionString reads (Server, Database,
        ''' Trusted_Connection), so the result parses back into the same fields. For example,
        ''' ("srv", "SQLEXPRESS", "Ventes") gives
        ''' "Server=srv\SQLEXPRESS;Database=Ventes;Trusted_Connection=True". A null or empty
        ''' instance drops the backslash part. Values are inserted verbatim, so they must not
        ''' contain ';' or '=', the characters the parser splits on.
        ''' </summary>
        Public Shared Function BuildConnectionString(ByVal sServeur As String, _
                                                     ByVal sInstance As String, _
                                                     ByVal sDatabase As String _
                                                    ) As String
            Return (If(String.IsNullOrEmpty(sInstance), $"Server={sServeur};Database={sDatabase};Trusted_Connection=True", _
                       $"Server={sServeur}\{sInstance};Database={sDatabase};Trusted_Connection=True"))
        End Function

        ''' <summary>
        ''' SQL login form, adding User and Pwd, which are again the keys the parser reads.
        ''' Trusted_Connection=False is written so that a reparse sets the connection as not
        ''' trusted.
        ''' </summary>
        Public Shared Function BuildConnectionString(ByVal sServeur As String, _
                                                     ByVal sInstance As String, _
                                                     ByVal sDatabase As String, _
                                                     ByVal sUser As String, _
                                                     ByVal sPwd As String _
                                                    ) As String
            Return (If(String.IsNullOrEmpty(sInstance), $"Server={sServeur};Database={sDatabase};User={sUser};Pwd={sPwd};Trusted_Connection=False", _
                       $"Server={sServeur}\{sInstance};Database={sDatabase};User={sUser};Pwd={sPwd};Trusted_Connection=False"))
        End Function


        ''' <summary>retourne DBNull.Value si le paramètre ne contient aucune information</summary>
        Public Shared Function FillParameter(ByVal valeur As String) As Object
            ' Nothing and "" become DBNull.Value, and anything else is trimmed. A string of spaces
            ' is therefore sent as "" rather than as DBNull.
            If String.IsNullOrEmpty(valeur) Then
                Return DBNull.Value
            Else
                Return valeur.Trim
            End If
        End Function

        ''' <summary>
        ''' Boolean has no value meaning "nothing", so False is sent as is and this overload never
        ''' returns DBNull.
        ''' </summary>
        Public Shared Function FillParameter(ByVal valeur As Boolean) As Object
            Return valeur
        End Function

        ''' <summary>retourne DBNull.Value si le paramètre ne contient aucune information</summary>
        Public Shared Function FillParameter(ByVal valeur As Byte) As Object
            ' In every numeric overload zero stands for "no value". A genuine 0 can never be
            ' stored through FillParameter.
            Return (If(valeur = 0, DBNull.Value, CObj(valeur)))
        End Function

        ''' <summary>retourne DBNull.Value si le paramètre ne contient aucune information</summary>
        Public Shared Function FillParameter(ByVal valeur As Integer) As Object
            Return (If(valeur = 0, DBNull.Value, CObj(valeur)))
        End Function

        ''' <summary>retourne DBNull.Value si le paramètre ne contient aucune information</summary>
        Public Shared Function FillParameter(ByVal valeur As Long) As Object
            Return (If(valeur = 0, DBNull.Value, CObj(valeur)))
        End Function

        ''' <summary>retourne DBNull.Value si le paramètre ne contient aucune information</summary>
        Public Shared Function FillParameter(ByVal valeur As Single) As Object
            ' The comparison is numeric, so -0.0 also becomes DBNull, while NaN is not equal to 0
            ' and is passed through.
            Return (If(valeur = 0, DBNull.Value, CObj(valeur)))
        End Function

        ''' <summary>retourne DBNull.Value si le paramètre ne contient aucune information</summary>
        Public Shared Function FillParameter(ByVal valeur As Double) As Object
            Return (If(valeur = 0, DBNull.Value, CObj(valeur)))
        End Function

        ''' <summary>retourne DBNull.Value si le paramètre ne contient aucune information</summary>
        Public Shared Function FillParameter(ByVal valeur As Decimal) As Object
            ' Decimal equality ignores scale, so 0.00@ also gives DBNull.
            Return (If(valeur = 0.0@, DBNull.Value, CObj(valeur)))
        End Function

        ''' <summary>retourne DBNull.Value si le paramètre ne contient aucune information</summary>
        Public Shared Function FillParameter(ByVal valeur As Date) As Object
            ' New Date is Date.MinValue, the value of a Date that was never set.
            Return (If(valeur = New Date, DBNull.Value, CObj(valeur)))
        End Function
    End Class
End Namespace
