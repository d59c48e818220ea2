Imports System.Reflection
Imports GallaTor.Common
Imports GallaTor.Data

Namespace GallaTor.Objets.Core
    ''' <summary>
    ''' Classe de collection d'objets <see cref="DataEntity"/>.
    ''' </summary>
    ''' <typeparam name="T">Type d'objets <see cref="DataEntity"/> contenus par la collection.</typeparam>
    <Serializable> _
    Public MustInherit Class BaseDataEntityCollection(Of T As DataEntity)
        Inherits BaseEntityCollection(Of T)
        Implements IDataEntityCollection

        Protected Sub New()
            Call Me.Initialize()
        End Sub

        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

        End Sub

        Private Sub Initialize()
            Me._IsExecutingQuery = False
        End Sub

        Protected Overridable Overloads Sub InitializeCollection(ByVal dTable As DataTable)
            If (dTable Is Nothing) Then Throw New ArgumentNullException("dTable")
            ' The collection is always cleared before the table is loaded.
            Call Me.Fill(True, dTable)
        End Sub

#Region "Sérialisation"

        <Security.SecurityCritical>
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            Call MyBase.GetObjectData(info, context)
        End Sub

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As FastSerializer.SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            With writer
                ' Must stay after the base data and in the same order as the reads in
                ' InternalDeserializeOwnedData.
                .Write(Me._IsExecutingQuery)
            End With
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As FastSerializer.SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                Me._IsExecutingQuery = .ReadBoolean()
            End With
        End Sub

#End Region

#Region "IDataEntityCollection"

#Region "Events"

        Public Event BeginExecQuery As EventHandler(Of BeginExecQueryEventArgs) Implements IDataEntityCollection.BeginExecQuery

        Protected Overridable Sub OnBeginExecQuery(ByVal e As BeginExecQueryEventArgs)
            ' The flag is set before raising, so handlers already see the query as running.
            Me._IsExecutingQuery = True
            RaiseEvent BeginExecQuery(Me, e)
        End Sub

        Public Event EndExecQuery As EventHandler(Of EndExecQueryEventArgs) Implements IDataEntityCollection.EndExecQuery

        Protected Overridable Sub OnEndExecQuery(ByVal e As EndExecQueryEventArgs)
            Me._IsExecutingQuery = False
            RaiseEvent EndExecQuery(Me, e)
        End Sub

        Public Event ExecQueryError As EventHandler(Of ExecQueryErrorEventArgs) Implements IDataEntityCollection.ExecQueryError

        Protected Overridable Sub OnExecQueryError(ByVal e As ExecQueryErrorEventArgs)
            ' An error also ends the query, so IsExecutingQuery goes back to False as with
            ' EndExecQuery.
            Me._IsExecutingQuery = False
            RaiseEvent ExecQueryError(Me, e)
        End Sub

#End Region

#Region "Properties"

        Private _IsExecutingQuery As Boolean

        ''' <summary>
        ''' Obtient une valeur indiquant si la collection est en train de charger ou recharger ses données depuis un serveur de base de données.
        ''' </summary>
        Public ReadOnly Property IsExecutingQuery() As Boolean Implements IDataEntityCollection.IsExecutingQuery
            Get
                Return Me._IsExecutingQuery
            End Get
        End Property

#End Region

#Region "Event Handling"

        ''' <summary>
        ''' The sender is ignored. The event is raised again with this collection as sender.
        ''' </summary>
        Friend Sub HandleBeginExecQuery(ByVal sender As Object, ByVal e As BeginExecQueryEventArgs) Implements IDataEntityCollection.HandleBeginExecQuery
            Call Me.OnBeginExecQuery(e)
        End Sub

        Friend Sub HandleEndExecQuery(ByVal sender As Object, ByVal e As EndExecQueryEventArgs) Implements IDataEntityCollection.HandleEndExecQuery
            Call Me.OnEndExecQuery(e)
        End Sub

        Friend Sub HandleExecQueryError(ByVal sender As Object, ByVal e As ExecQueryErrorEventArgs) Implements IDataEntityCollection.HandleExecQueryError
            Call Me.OnExecQueryError(e)
        End Sub

#End Region

#Region "SQL Spying"

        ''' <summary>
        ''' Obtient une valeur indiquant si les requêtes SQL exécutées par l'objet sont enregistrées.
        ''' </summary>
        Public ReadOnly Property LoggingSqlCommands() As Boolean Implements IDataEntityCollection.LoggingSqlCommands
            Get
                ' This reflects the shared DataAccessSpy state, not only a session started by this
                ' collection.
                Return DataAccessSpy.SpyActive
            End Get
        End Property

        Private _SpyGuid As Guid

        Public Sub BeginLoggingSqlCommands(ByVal sTitreLogPart As String, ByVal bClearLogBefore As Boolean) Implements IDataEntityCollection.BeginLoggingSqlCommands
            ' The returned id identifies this logging session and is what StopLoggingSqlCommands
            ' passes back.
            Me._SpyGuid = DataAccessSpy.BeginLogging(sTitreLogPart, bClearLogBefore)
        End Sub

        Public Sub StopLoggingSqlCommands() Implements IDataEntityCollection.StopLoggingSqlCommands
            Call DataAccessSpy.StopLogging(Me._SpyGuid)
        End Sub

#End Region

#End Region

        ''' <summary>
        ''' Remplit la collection à partir d'une table de données.
        ''' </summary>
        Public Overridable Overloads Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal dTable As DataTable)
            If (dTable Is Nothing) Then Throw New ArgumentNullException("dTable")

            Dim oEntity As Object
            Dim iIndex As Integer
            ' One id ties together the begin, per-row progress and end events of this fill.
            Dim dOperationId As Guid = Guid.NewGuid()

            ' Début du remplissage et lancement de l'événement approprié
            If (dTable.Rows.Count > 0) Then
                Call Me.OnBeginLoadData(New BeginLoadDataEventArgs(dTable.Rows.Count, dOperationId))
                iIndex = 0
            End If

            ' List-changed notifications are held for the whole load, including the optional
            ' Clear, so listeners are not notified once per added item. The returned id must be
            ' passed back to UnlockListChangedEvent.
            Dim dListChangedEventLockId As Guid = Me.LockListChangedEvent()
            Try
                If (bClearCollectionBefore) Then Call Me.Clear()

                ' The progress event is raised for every row, including rows whose entity could not be
                ' built or failed CheckElementLoading.
                For Each drLine As DataRow In dTable.Rows
                    ' Counting starts before the entity is built, so the first row gets index 1 and
                    ' the last gets Rows.Count. The third of ten rows is reported as 3/10.
                    iIndex += 1 ' Pour le pourcentage indicatif d'avancement du remplissage

                    ' Créer l'objet et le charger
                    oEntity = Common.Extensions.CreateInstance(Me.ItemType, BindingFlags.DeclaredOnly Or BindingFlags.NonPublic Or BindingFlags.Instance, New Object() {drLine, iIndex})
                    ' Si CreateInstance a retourné Nothing, c'est qu'il y a eu une erreur, l'objet est ignoré
                    If (oEntity IsNot Nothing) Then
                        ' ProcessLoadingElement may return a different instance. That returned object
                        ' is the one validated and added.
                        oEntity = Me.ProcessLoadingElement(DirectCast(oEntity, T))

                        ' L'objet est chargé, on teste s'il est valide, auquel cas on l'ajoute
                        If (Me.CheckElementLoading(DirectCast(oEntity, T))) Then Call MyBase.Add(DirectCast(oEntity, T))
                    End If

                    ' Envoyer un événement au sujet de l'objet chargé, pour le suivi du remplissage
                    Call Me.OnDataLoading(New DataLoadingEventArgs(iIndex, dTable.Rows.Count, dOperationId))
                Next
            Finally
                Call Me.UnlockListChangedEvent(dListChangedEventLockId, True)
            End Try
            ' The end event is raised after notifications are unlocked, so the list is complete
            ' when handlers run.
            If (dTable.Rows.Count > 0) Then Call Me.OnEndLoadData(New EndLoadDataEventArgs(dOperationId))
        End Sub

        ''' <summary>
        ''' Recharge tous les objets gérés par la collection.
        ''' </summary>
        Public Function ReloadAll() As Boolean Implements IDataEntityCollection.ReloadAll
            Dim bSuccess As Boolean = True

            Dim dListChangedEventLockId As Guid = Me.LockListChangedEvent()
            ' Every active item is reloaded even after a failure. The result is False if any
            ' reload failed, and True for an empty collection.
            For Each oEntity As T In Me.ActiveItems
                If (Not oEntity.Reload()) Then bSuccess = False
            Next
            Call Me.UnlockListChangedEvent(dListChangedEventLockId)

            Return bSuccess
        End Function

        ''' <summary>
        ''' Obtient l'index d'un objet <see cref="DataEntity"/> en fonction de sa clé primaire de base de données.
        ''' </summary>
        ''' <returns>Retourne <c>-1</c> si non trouvé.</returns>
        Public Function FindObjectIndexByDatabasePrimaryKey(ByVal primaryKey As Object) As Integer Implements IDataEntityCollection.FindObjectIndexByDatabasePrimaryKey
            ' Items without a key value are skipped. Equals is called on the stored key, so
            ' primaryKey must have the same type. A boxed Integer 5 does not equal a boxed Long 5.
            ' The first match wins.
            If (Me.Items.Count = 0) Then Return -1

            For i As Integer = 0 To Me.Items.Count - 1
                If (Me.Items(i).DatabasePrimaryKeyValue Is Nothing) Then Continue For
                If (Me.Items(i).DatabasePrimaryKeyValue.Equals(primaryKey)) Then
                    Return i
                End If
            Next
            Return -1
        End Function

#Region "DataProcessing Events"

        ''' <summary>
        ''' Connecte les événements de suivi de traitement d'un élément de base de données et d'un gestionnaire.
        ''' </summary>
        Protected Shared Sub ConnectDataProcessingEvents(entity As IDataProcessingBasicEvent, handler As EventHandler(Of DataProcessingEventArgs))
            ' A Nothing handler does nothing. Disconnecting requires the same handler instance
            ' that was connected.
            If (handler Is Nothing) Then Return
            If (entity IsNot Nothing) Then AddHandler entity.DataProcessingEventOccured, handler
        End Sub

        ''' <summary>
        ''' Déconnecte les événements de suivi de traitement d'un élément de base de données et d'un gestionnaire.
        ''' </summary>
        Protected Shared Sub DisconnectDataProcessingEvents(entity As IDataProcessingBasicEvent, handler As EventHandler(Of DataProcessingEventArgs))
            If (handler Is Nothing) Then Return
            If (entity IsNot Nothing) Then RemoveHandler entity.DataProcessingEventOccured, handler
        End Sub

        ''' <summary>
        ''' Connecte les événements de suivi de traitement d'un élément de base de données et d'un worker à un gestionnaire.
        ''' </summary>
        Protected Shared Sub ConnectDataProcessingEvents(entity As IDataProcessingBasicEvent, worker As IDataProcessingBasicEvent, handler As EventHandler(Of DataProcessingEventArgs))
            ' Entity and worker are handled independently, so either may be Nothing.
            If (handler Is Nothing) Then Return
            If (entity IsNot Nothing) Then AddHandler entity.DataProcessingEventOccured, handler
            If (worker IsNot Nothing) Then AddHandler worker.DataProcessingEventOccured, handler
        End Sub

        ''' <summary>
        ''' Déconnecte les événements de suivi de traitement d'un élément de base de données et d'un worker d'un gestionnaire.
        ''' </summary>
        Protected Shared Sub DisconnectDataProcessingEvents(entity As IDataProcessingBasicEvent, worker As IDataProcessingBasicEvent, handler As EventHandler(Of DataProcessingEventArgs))
            If (handler Is Nothing) Then Return
            If (entity IsNot Nothing) Then RemoveHandler entity.DataProcessingEventOccured, handler
            If (worker IsNot Nothing) Then RemoveHandler worker.DataProcessingEventOccured, handler
        End Sub

#End Region

    End Class
End Namespace
