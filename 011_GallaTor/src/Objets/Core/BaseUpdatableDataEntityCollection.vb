Imports GallaTor.FastSerializer
Imports GallaTor.Data
Imports GallaTor.Common
Imports System.Data.Common

Namespace GallaTor.Objets.Core
    ''' <summary>
    ''' Offre les fonctionnalités liées à la capacité de MAJ au travers
    ''' d'un lot d'objets
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <remarks>Les objets de type <typeparamref name="T"/> doivent dériver de <see cref="UpdatableDataEntity"/>.</remarks>
    <Serializable()> Public MustInherit Class BaseUpdatableDataEntityCollection(Of T As UpdatableDataEntity)
        Inherits BaseDataEntityCollection(Of T)
        Implements IUpdatableDataEntityCollection

#Region "Constructeurs"
        ''' <summary>
        ''' Initialise une instance de la classe <see cref="BaseUpdatableDataEntityCollection(Of T)"/>
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Initialise une instance de la classe <see cref="BaseUpdatableDataEntityCollection(Of T)"/>
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

        '/////////////////////////////////////////////////////////////////////////////////////////////////////////////	
        '//  					PROCEDURE Initialize					                                            //
        '/////////////////////////////////////////////////////////////////////////////////////////////////////////////	
        '''¤<summary>Charge les éléments contenus dans la table</summary>
        Protected Overloads Overrides Sub InitializeCollection(dTable As System.Data.DataTable)
            'On stock initialement chaque nouvel objet ajouter
            AutoValidateOnAdding = True
            ' Every initializer resets both flags to True, overwriting any value set earlier, and
            ' does so before the null check, so they are set even when it throws.
            DeleteOnListRemove = True
            If dTable Is Nothing Then Throw New ArgumentNullException("dTable")
            'Remplissage avec les données du tableau
            Fill(True, False, dTable)
        End Sub

        ''' <summary>
        ''' Charge les éléments contenus dans la table
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Overloads Sub InitializeCollection(dTable As DataTable, bAutoValidateOnElementLoading As Boolean)
            'On stock initialement chaque nouvel objet ajouter
            AutoValidateOnAdding = True
            DeleteOnListRemove = True
            If dTable Is Nothing Then Throw New ArgumentNullException("dTable")
            'Remplissage avec les données du tableau
            Fill(True, bAutoValidateOnElementLoading, dTable)
        End Sub

        ''' <summary>
        ''' Charge les éléments de la requète
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overloads Overrides Sub InitializeCollection(queryResult As IEnumerable(Of T))
            'On stock initialement chaque nouvel objet ajouter
            AutoValidateOnAdding = True
            DeleteOnListRemove = True
            ' Past this check, query results always go through Validate as they are added, while
            ' the table overload without a flag loads with validation off.
            If queryResult Is Nothing Then Throw New ArgumentNullException("queryResult")
            'Remplissage avec les données du tableau
            Fill(True, True, queryResult)
        End Sub

#Region "Serialization"
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            With writer
                ' The two flags are written after the base data in this order.
                ' InternalDeserializeOwnedData reads them back in the same order, so a new field
                ' must be added to both at the same position.
                .Write(AutoValidateOnAdding)
                .Write(DeleteOnListRemove)
            End With
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                ' Reads mirror the writes: base data first, then AutoValidateOnAdding, then
                ' DeleteOnListRemove.
                AutoValidateOnAdding = .ReadBoolean()
                DeleteOnListRemove = .ReadBoolean()
            End With
        End Sub
#End Region

#Region "Data Processing"
        ''' <summary>
        ''' Chaine de connexion
        ''' </summary>
        ''' <value>String</value>
        ''' <remarks>get ou set la valeur de <see cref="IUpdateDataWorker.ChaineConnexion"/>
        ''' Positionne la valeur dans le propriété <see cref="UpdateDataWorker"/></remarks>
        Protected Property ChaineConnexion() As String
            Get
                ' UpdateDataWorker must be set before this property or the Execute methods are
                ' used; unlike the transaction methods, they call it without checking for Nothing.
                Return UpdateDataWorker.ChaineConnexion
            End Get
            Set(ByVal Value As String)
                UpdateDataWorker.ChaineConnexion = Value
            End Set
        End Property

        ''' <summary>
        ''' Retourne si la Transaction est en cours ou non
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <remarks>Readonly propriété</remarks>
        Protected ReadOnly Property IsTransactionRunning() As Boolean
            Get
                ' False when no worker is set; BeginTransaction, CommitTransaction and
                ' RollbackTransaction then do nothing.
                Return UpdateDataWorker IsNot Nothing AndAlso UpdateDataWorker.IsTransactionRunning
            End Get
        End Property

        ''' <summary>
        ''' Stock le GUID de la transaction pour le commit ou rollback ultérieur
        ''' </summary>
        Private _TransGuid As Guid

        ''' <summary>
        ''' Lance dans la couche DAL une transaction SQL
        ''' </summary>
        ''' <remarks>Utilise la propriété <see cref="UpdateDataWorker"/></remarks>
        Protected Overloads Sub BeginTransaction()
            BeginTransaction(IsolationLevel.ReadCommitted, False)
        End Sub

        ''' <summary>
        ''' Lance dans la couche DAL une transaction SQL
        ''' </summary>
        ''' <param name="eLevelIsolation">Niveau d'isolation de la transaction</param>
        ''' <remarks>Utilise la propriété <see cref="UpdateDataWorker"/></remarks>
        Protected Overloads Sub BeginTransaction(eLevelIsolation As System.Data.IsolationLevel)
            BeginTransaction(eLevelIsolation, False)
        End Sub

        ''' <summary>
        ''' Lance dans la couche DAL une transaction SQL
        ''' </summary>
        ''' <param name="eLevelIsolation">Niveau d'isolation de la transaction</param>
        ''' <param name="bLogger">Est-ce que la transaction doit être loggée</param>
        ''' <remarks>Utilise la propriété <see cref="UpdateDataWorker"/></remarks>
        Protected Overloads Sub BeginTransaction(eLevelIsolation As System.Data.IsolationLevel, bLogger As Boolean)
            ' A transaction is started only when none is running. Otherwise _TransGuid keeps its
            ' previous value and the running transaction is left alone. The shorter overloads
            ' default to ReadCommitted without logging.
            If UpdateDataWorker IsNot Nothing AndAlso Not UpdateDataWorker.IsTransactionRunning Then
                _TransGuid = UpdateDataWorker.BeginTransaction(eLevelIsolation, bLogger)
            End If
        End Sub

        ''' <summary>
        ''' Commit de la transation SQL
        ''' </summary>
        ''' <remarks>Utilise la propriété <see cref="UpdateDataWorker"/></remarks>
        Protected Sub CommitTransaction()
            If UpdateDataWorker IsNot Nothing AndAlso UpdateDataWorker.IsTransactionRunning Then
                ' This acts on whatever transaction the worker has running, passing the guid
                ' stored by the last BeginTransaction that started one here.
                UpdateDataWorker.CommitTransaction(_TransGuid)
            End If
        End Sub

        ''' <summary>
        ''' Annule la transaction SQL
        ''' </summary>
        ''' <remarks>Utilise la propriété <see cref="UpdateDataWorker"/></remarks>
        Protected Sub RollbackTransaction()
            If UpdateDataWorker IsNot Nothing AndAlso UpdateDataWorker.IsTransactionRunning Then
                UpdateDataWorker.RollbackTransaction(_TransGuid)
            End If
        End Sub

        ''' <summary>
        ''' Execute une procédure sans valeur de retour
        ''' </summary>
        ''' <param name="eCommandType">Type de la commande exécutée</param>
        ''' <param name="sCommandText">Specifie le nom de la procédure stockée à exécuter</param>
        ''' <param name="oCommandParameters">Liste des paramètres passés à la requête</param>
        ''' <remarks>Si <paramref name="sCommandText"/> est vide, Rien ne se passe.</remarks>
        Protected Overloads Function ExecuteNonQuery(eCommandType As System.Data.CommandType, sCommandText As String, ByVal ParamArray oCommandParameters() As System.Data.Common.DbParameter) As QueryResult
            Return UpdateDataWorker.ExecuteNonQuery(eCommandType, sCommandText, oCommandParameters)
        End Function

        ''' <summary>
        ''' Execute une procédure sans valeur de retour
        ''' </summary>
        ''' <param name="eCommandType">Type de la commande exécutée</param>
        ''' <param name="sCommandText">Specifie le nom de la procédure stockée à exécuter</param>
        ''' <param name="iTimeout">Specifie le timeout</param>
        ''' <param name="oCommandParameters">Liste des paramètres passés à la requête</param>
        ''' <remarks>Si <paramref name="sCommandText"/> est vide, Rien ne se passe.</remarks>
        Protected Overloads Function ExecuteNonQuery(eCommandType As System.Data.CommandType, sCommandText As String, iTimeout As Integer, ByVal ParamArray oCommandParameters() As System.Data.Common.DbParameter) As QueryResult
            Return UpdateDataWorker.ExecuteNonQuery(eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        ''' <summary>
        ''' Execute une procédure sans valeur de retour en dehors de toute transaction.
        ''' </summary>
        ''' <param name="eCommandType">Type de la commande exécutée</param>
        ''' <param name="sCommandText">Specifie le nom de la procédure stockée à exécuter</param>
        ''' <param name="oCommandParameters">Liste des paramètres passés à la requête</param>
        ''' <remarks>Si <paramref name="sCommandText"/> est vide, Rien ne se passe.</remarks>
        ''' <exception cref="ArgumentNullException">Si <paramref name="sCommandText"/> est null ou empty(ErrCode=ERR_INVALID_PARAM_VALUE)</exception>
        Protected Overloads Function ExecuteNonQueryNotTransactionnal(eCommandType As System.Data.CommandType, sCommandText As String, ByVal ParamArray oCommandParameters() As System.Data.Common.DbParameter) As QueryResult
            Return UpdateDataWorker.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, oCommandParameters)
        End Function

        ''' <summary>
        ''' Execute une procédure sans valeur de retour en dehors de toute transaction.
        ''' </summary>
        ''' <param name="eCommandType">Type de la commande exécutée</param>
        ''' <param name="sCommandText">Specifie le nom de la procédure stockée à exécuter</param>
        ''' <param name="iTimeout">Specifie le timeout</param>
        ''' <param name="oCommandParameters">Liste des paramètres passés à la requête</param>
        ''' <remarks>Si <paramref name="sCommandText"/> est vide, Rien ne se passe.</remarks>
        Protected Overloads Function ExecuteNonQueryNotTransactionnal(eCommandType As System.Data.CommandType, sCommandText As String, iTimeout As Integer, ByVal ParamArray oCommandParameters() As System.Data.Common.DbParameter) As QueryResult
            Return UpdateDataWorker.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        ''' <summary>
        ''' Execute une procédure sans valeur de retour
        ''' </summary>
        ''' <param name="handler">Handler des événements de traitement processing</param>
        ''' <param name="eCommandType">Type de la commande exécutée</param>
        ''' <param name="sCommandText">Specifie le nom de la procédure stockée à exécuter</param>
        ''' <param name="oCommandParameters">Liste des paramètres passés à la requête</param>
        ''' <remarks>Si <paramref name="sCommandText"/> est vide, Rien ne se passe.</remarks>
        Protected Overloads Function ExecuteNonQuery(handler As EventHandler(Of DataProcessingEventArgs), eCommandType As CommandType, sCommandText As String, ByVal ParamArray oCommandParameters() As DbParameter) As QueryResult
            Return UpdateDataWorker.ExecuteNonQuery(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        ''' <summary>
        ''' Execute une procédure sans valeur de retour
        ''' </summary>
        ''' <param name="handler">Handler des événements de traitement processing</param>
        ''' <param name="eCommandType">Type de la commande exécutée</param>
        ''' <param name="sCommandText">Specifie le nom de la procédure stockée à exécuter</param>
        ''' <param name="iTimeout">Specifie le timeout</param>
        ''' <param name="oCommandParameters">Liste des paramètres passés à la requête</param>
        ''' <remarks>Si <paramref name="sCommandText"/> est vide, Rien ne se passe.</remarks>
        Protected Overloads Function ExecuteNonQuery(handler As EventHandler(Of DataProcessingEventArgs), eCommandType As CommandType, sCommandText As String, iTimeout As Integer, ByVal ParamArray oCommandParameters() As DbParameter) As QueryResult
            Return UpdateDataWorker.ExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function

        ''' <summary>
        ''' Execute une procédure sans valeur de retour en dehors de toute transaction.
        ''' </summary>
        ''' <param name="handler">Handler des événements de traitement processing</param>
        ''' <param name="eCommandType">Type de la commande exécutée</param>
        ''' <param name="sCommandText">Specifie le nom de la procédure stockée à exécuter</param>
        ''' <param name="oCommandParameters">Liste des paramètres passés à la requête</param>
        ''' <remarks>Si <paramref name="sCommandText"/> est vide, Rien ne se passe.</remarks>
        ''' <exception cref="ArgumentNullException">Si <paramref name="sCommandText"/> est null ou empty(ErrCode=ERR_INVALID_PARAM_VALUE)</exception>
        Protected Overloads Function ExecuteNonQueryNotTransactionnal(handler As EventHandler(Of DataProcessingEventArgs), eCommandType As CommandType, sCommandText As String, ByVal ParamArray oCommandParameters() As DbParameter) As QueryResult
            Return UpdateDataWorker.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, oCommandParameters)
        End Function

        ''' <summary>
        ''' Execute une procédure sans valeur de retour en dehors de toute transaction.
        ''' </summary>
        ''' <param name="handler">Handler des événements de traitement processing</param>
        ''' <param name="eCommandType">Type de la commande exécutée</param>
        ''' <param name="sCommandText">Specifie le nom de la procédure stockée à exécuter</param>
        ''' <param name="iTimeout">Specifie le timeout</param>
        ''' <param name="oCommandParameters">Liste des paramètres passés à la requête</param>
        ''' <remarks>Si <paramref name="sCommandText"/> est vide, Rien ne se passe.</remarks>
        Protected Overloads Function ExecuteNonQueryNotTransactionnal(handler As EventHandler(Of DataProcessingEventArgs), eCommandType As CommandType, sCommandText As String, iTimeout As Integer, ByVal ParamArray oCommandParameters() As DbParameter) As QueryResult
            Return UpdateDataWorker.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, iTimeout, oCommandParameters)
        End Function
#End Region

#Region "Fill data"
        ''' <summary>
        ''' Stock si les objets <typeparamref name="T"/> sont vérifiés en auto en l'ajoutant
        ''' </summary>
        ''' <remarks>Si true, l'objet de type <typeparamref name="T"/> est valider à l'ajout, TOUJOURS true par défaut</remarks>
        Public Property AutoValidateOnAdding() As Boolean

        ''' <summary>
        ''' Remplit l'instance de la classe <see cref="BaseUpdatableDataEntityCollection(Of T)"/> à partir d'une <see cref="System.Data.DataTable"/>
        ''' </summary>
        ''' <param name="bClearCollectionBefore">Si true, vide la collection avant le remplissage</param>
        ''' <param name="bAutoValidateOnElementLoading">Si true, valide chaque élément lors du remplissage, et ne l'ajoute que si valide,
        ''' mettant ainsi chaque élément ajouter avec la propriété <see cref="UpdatableDataEntity.EstPersistant"/> fixée à true.</param>
        ''' <param name="dTable"><strong>Réservé au Remplissage</strong> <see cref="System.Data.DataTable"/> source</param>
        ''' <remarks></remarks>
        Public Overridable Overloads Sub Fill(bClearCollectionBefore As Boolean, bAutoValidateOnElementLoading As Boolean, dTable As System.Data.DataTable)
            If dTable Is Nothing Then Throw New ArgumentNullException("dTable")
            Dim oTempo As [Object]
            Dim iDataLoadingPosition As Integer
            Dim iLoadDataIndex As Guid = Guid.NewGuid
            'Declenchement de l'évènement de chargement
            If dTable.Rows.Count > 0 Then
                OnBeginLoadData(New BeginLoadDataEventArgs(dTable.Rows.Count, iLoadDataIndex))
                iDataLoadingPosition = 0
            End If

            ' List change events are held for the whole load, including the Clear, and released
            ' once after the loop, even on an exception, with one Reset.
            Dim iIndexEvent As Guid = LockListChangedEvent()
            Dim bTempAutoValidate As Boolean = AutoValidateOnAdding
            Try
                If bClearCollectionBefore Then Clear()

                ' The caller's AutoValidateOnAdding is swapped for the load setting, so
                ' BeforeInsertItem validates or not per this call, and the previous value is restored
                ' after the loop.
                AutoValidateOnAdding = bAutoValidateOnElementLoading
                For Each drRow As DataRow In dTable.Rows
                    ' Positions start at 1: the counter is raised before the row is used, so the first
                    ' row is created with position 1 and reported as 1 of Rows.Count.
                    iDataLoadingPosition += 1
                    ' The flags ask for non-public instance members declared on ItemType itself, not
                    ' inherited ones.
                    oTempo = CreateInstance(ItemType, System.Reflection.BindingFlags.DeclaredOnly Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, drRow, iDataLoadingPosition)
                    ' A row for which no instance is created is skipped but still counted in the
                    ' progress.
                    If oTempo IsNot Nothing Then
                        oTempo = ProcessLoadingElement(DirectCast(oTempo, T))
                        ' CheckElementLoading can reject an element after ProcessLoadingElement has
                        ' run; it is then never passed to Add.
                        If CheckElementLoading(DirectCast(oTempo, T)) Then
                            Add(DirectCast(oTempo, T))
                        End If
                    End If
                    ' Progress is reported once per row, whether the row was added or not, so the last
                    ' event reads Rows.Count of Rows.Count.
                    OnDataLoading(New DataLoadingEventArgs(iDataLoadingPosition, dTable.Rows.Count, iLoadDataIndex))
                Next
            Finally
                AutoValidateOnAdding = bTempAutoValidate
                UnlockListChangedEvent(iIndexEvent, True)
            End Try
            '***************************************************************************************************************************
            'Fin de chargement
            '***************************************************************************************************************************
            If dTable.Rows.Count > 0 Then
                OnEndLoadData(New EndLoadDataEventArgs(iLoadDataIndex))
            End If
        End Sub

        ''' <summary>
        ''' Remplit l'instance de la classe <see cref="BaseUpdatableDataEntityCollection(Of T)"/> à partir d'une IEnumerable(Of <see cref="T"/>)
        ''' </summary>
        ''' <param name="bClearCollectionBefore">Si true, vide la collection avant le remplissage</param>
        ''' <param name="bAutoValidateOnElementLoading">Si true, valide chaque élément lors du remplissage, et ne l'ajoute que si valide,
        ''' mettant ainsi chaque élément ajouter avec la propriété <see cref="UpdatableDataEntity.EstPersistant"/> fixée à true.</param>
        ''' <param name="elements"><strong>Réservé au Remplissage</strong> <see cref="IEnumerable(Of T)"/> source</param>
        ''' <remarks></remarks>
        Public Overridable Overloads Sub Fill(bClearCollectionBefore As Boolean, bAutoValidateOnElementLoading As Boolean, elements As IEnumerable(Of T))
            If elements Is Nothing Then Throw New ArgumentNullException("elements")
            ' Here Clear runs before the list change lock is taken, unlike the DataTable overload,
            ' so it is not covered by that lock.
            If bClearCollectionBefore Then Clear()
            Dim iLoadDataIndex As Guid = Guid.NewGuid
            Dim iDataLoadingPosition As Integer
            'Declenchement de l'évènement de chargement
            If elements.Count > 0 Then
                OnBeginLoadData(New BeginLoadDataEventArgs(elements.Count, iLoadDataIndex))
                iDataLoadingPosition = 0
            End If

            Dim iIndexEvent As Guid = LockListChangedEvent()
            Dim bTempAutoValidate As Boolean = AutoValidateOnAdding
            Try
                AutoValidateOnAdding = bAutoValidateOnElementLoading
                For Each elt As T In elements
                    If elt IsNot Nothing Then
                        elt = ProcessLoadingElement(elt)
                        If CheckElementLoading(elt) Then
                            Add(elt)
                        End If
                    End If

                    ' The position is raised after the element is handled, yet it still starts at 1.
                    ' Null elements are skipped but still counted.
                    iDataLoadingPosition += 1
                    OnDataLoading(New DataLoadingEventArgs(iDataLoadingPosition, elements.Count, iLoadDataIndex))
                Next
            Finally
                AutoValidateOnAdding = bTempAutoValidate
                UnlockListChangedEvent(iIndexEvent, True)
            End Try
            '***************************************************************************************************************************
            'Fin de chargement
            '***************************************************************************************************************************
            If elements.Count > 0 Then
                OnEndLoadData(New EndLoadDataEventArgs(iLoadDataIndex))
            End If
        End Sub

        ''' <summary>
        ''' Procédure déclencher lors des changements de DataState des objets pour forcer le ListChangedEvent
        ''' </summary>
        Private Sub FireListChangedFromDataState(sender As Object, e As DataStateChangedEventArgs)
            ' No ItemChanged is raised while list change events are turned off.
            If Not RaiseListChangedEvents Then Exit Sub

            ' Only items inserted or set into this list are wired to this handler, and those are
            ' of type T.
            Dim oItem As T = DirectCast(sender, T)
            ' The index is looked up by ObjectId when the event fires, because the item may have
            ' moved since it was added.
            Dim iIndex As Integer = FindObjectIndexByGuid(oItem.ObjectId)

            OnListChanged(New EntityListChangedEventArgs(ComponentModel.ListChangedType.ItemChanged, iIndex, oItem.IsProcessingDataMajSync))
        End Sub
#End Region

#Region "DeleteOnListRemove"
        ''' <summary>
        ''' Si l'ajout d'un élément supprime ou pas l'élément dans la base de
        ''' données
        ''' </summary>
        Public Property DeleteOnListRemove() As Boolean

        Protected Overrides Function BeforeInsertItem(index As Integer, item As T) As Boolean
            If item Is Nothing Then
                Throw New ArgumentNullException("item")
            End If

            ' Every item inserted is watched, so a DataState change on it raises ItemChanged for
            ' its row.
            AddHandler item.DataStateChanged, AddressOf FireListChangedFromDataState

            ' With AutoValidateOnAdding True, the item's own Validate result replaces the base
            ' check entirely; with False, only the base check applies.
            Dim bAccepted As Boolean
            If Not AutoValidateOnAdding Then
                bAccepted = MyBase.BeforeInsertItem(index, item)
            Else
                bAccepted = item.Validate()
            End If
            If Not bAccepted Then RemoveHandler item.DataStateChanged, AddressOf FireListChangedFromDataState
            Return bAccepted

        End Function

        Protected Overrides Function BeforeSetItem(index As Integer, item As T) As Boolean
            If item Is Nothing Then
                Throw New ArgumentNullException("item")
            End If
            ' Replacing an item never validates it, whatever AutoValidateOnAdding says.
            AddHandler item.DataStateChanged, AddressOf FireListChangedFromDataState
            Return MyBase.BeforeSetItem(index, item)
        End Function

        ''' <summary>
        ''' Méthode utilisable sur l'événement avant la suppression d'un élément
        ''' de la liste.
        ''' </summary>
        ''' <param name="index">Index de</param>
        ''' <param name="item"></param>
        ''' <returns></returns>
        ''' <remarks>Supprime l'élément si <see cref="DeleteOnListRemove"/> = true</remarks>
        Protected Overrides Function BeforeRemoveItem(index As Integer, item As T) As Boolean
            If item Is Nothing Then
                Throw New ArgumentNullException("item")
            End If

            ' Detaching first means any DataStateChanged raised by Delete no longer reaches
            ' FireListChangedFromDataState for an item that is leaving the list.
            RemoveHandler item.DataStateChanged, AddressOf FireListChangedFromDataState
            ' Removal calls Delete only when DeleteOnListRemove is True; otherwise the item just
            ' leaves the list and its DataState is not touched here.
            If DeleteOnListRemove Then item.Delete()
            Return MyBase.BeforeRemoveItem(index, item)
        End Function

#End Region

#Region "Update"
        ''' <summary>
        ''' Propriétés read-only retournant si la collection a été modifié
        ''' </summary>
        ''' <value>True si un des éléments contenu a une propriété <see cref="UpdatableDataEntity.IsDirty"/> à true</value>
        ''' <remarks>Récupère grâce à la clause Where la valeur de la propriété
        ''' <see cref="UpdatableDataEntity.IsDirty"/> pour chaque élément contenu que l'on compte</remarks>
        Public ReadOnly Property IsDirty() As Boolean Implements IUpdatableDataEntityCollection.IsDirty
            Get
                'http://msdn.microsoft.com/en-us/library/bb358756.aspx
                'http://www.codeproject.com/KB/linq/LINQIntro.aspx
                Return Me.ChangedItems.Count <> 0
            End Get
        End Property

        ''' <summary>
        ''' Récupére dans une collection tous les objets modifiés
        ''' </summary>
        ''' <value>Une collection de type <see cref="System.Collections.ObjectModel.Collection(Of t)"/></value>
        ''' <remarks>Récupère grâce à ou une clause Where la valeur de la propriété
        ''' <see cref="UpdatableDataEntity.IsDirty"/> pour chaque élément contenu
        ''' et les auxquelles, si la propriété <see cref="UpdatableDataEntity.EstPersistant"/> est vraie
        ''' pour les éléments supprimés plus la clause Union les éléments de la collection
        ''' <see cref="BaseDataEntityCollection(Of T).RemovedItems"/> qui possède un <see cref="UpdatableDataEntity.DataState"/> à <see cref="DataState.Deleted"/>
        ''' et <see cref="UpdatableDataEntity.EstPersistant"/> à <c>true</c>.</remarks>
        Public ReadOnly Property ChangedItems() As System.Collections.ObjectModel.Collection(Of T)
            Get
                'http://msdn.microsoft.com/en-us/library/bb358756.aspx
                'http://www.codeproject.com/KB/linq/LINQIntro.aspx
                Dim item = From elt In Items
                           Where elt.IsDirty

                ' A removed item counts as changed only when it is Deleted and EstPersistant; a
                ' removed item that never reached the database has nothing to delete there.
                Dim curDeletedItems = From elt In RemovedItems
                                      Where elt.DataState = DataState.Deleted And elt.EstPersistant
                ' Union drops duplicates, so an item found in both lists appears once. A new
                ' collection is built on every call, so IsDirty scans both lists each time it is
                ' read.
                Return New System.Collections.ObjectModel.Collection(Of T)(item.Union(curDeletedItems).ToList)
            End Get
        End Property

        Public ReadOnly Property UntypedChangedItems() As System.Collections.ICollection Implements IUpdatableDataEntityCollection.UntypedChangedItems
            Get
                Return ChangedItems
            End Get
        End Property

        ''' <summary>
        ''' Récupére dans une collection tous les objets actifs (pas supprimé)
        ''' </summary>
        ''' <value>Une collection de type <see cref="System.Collections.ObjectModel.Collection(Of t)"/></value>
        ''' <remarks>Récupère les éléments contenus et les éléments de la collection
        ''' <see cref="BaseDataEntityCollection(Of T).RemovedItems"/> dont le <see cref="UpdatableDataEntity.DataState"/> est différent de <see cref="DataState.Deleted"/>.</remarks>
        Public Overrides ReadOnly Property ActiveItems() As System.Collections.ObjectModel.Collection(Of T)
            Get
                'http://msdn.microsoft.com/en-us/library/bb358756.aspx
                'http://www.codeproject.com/KB/linq/LINQIntro.aspx
                Dim activeItem = From elt In Items
                                 Where elt.DataState <> DataState.Deleted

                ' Removed items whose DataState is not Deleted still count as active, for example
                ' items taken out while DeleteOnListRemove is False and never deleted otherwise.
                Dim curDeletedItems = From elt In RemovedItems
                                      Where elt.DataState <> DataState.Deleted

                Return New System.Collections.ObjectModel.Collection(Of T)(activeItem.Union(curDeletedItems).ToList)
            End Get
        End Property

        ''' <summary>
        ''' Supprime les objets de la collection 'removedItems' non utiles...
        ''' </summary>
        ''' <remarks>la collection <see cref="BaseDataEntityCollection(Of T).RemovedItems"/> a sa fonction, mais durant les
        ''' MAJ, à mesure que les objet sont MAJ, il est important de
        ''' <c>nettoyer</c> cette collection temporaire.</remarks>
        Public Sub ClearUselessObjects()
            ' In this filter And binds tighter than Or. An item is dropped when it is Deleted with
            ' UpdateOk, or when it is Added. A Deleted item whose UpdateState is not UpdateOk is
            ' kept, while any Added item is dropped whatever its UpdateState.
            Dim curTempo = (From elt In RemovedItems
                            Where Not (elt.DataState = DataState.Deleted And elt.UpdateState = UpdateState.UpdateOk Or elt.DataState = DataState.Added)).ToList()

            ' The kept items are copied out with ToList first, because the query reads
            ' RemovedItems and could not run after it is cleared. They are put back in their
            ' original order.
            RemovedItems.Clear()
            For Each curObj In curTempo
                RemovedItems.Add(curObj)
            Next
        End Sub

        ''' <summary>
        ''' Supprime tous les éléments contenus dans la collection de l'objet suivant le critère défini par la propriété <see cref="UpdatableDataEntity.EstPersistant"/>
        ''' </summary>
        Public Function DeleteAll() As Boolean
            Dim iIndexEvent As Guid = LockListChangedEvent()
            ' The first item is always deleted and then removed until the list is empty. The first
            ' failed Delete stops the loop and returns False; the items removed before it stay
            ' removed and the rest stay in the list.
            While Count > 0
                If Not Items(0).Delete Then
                    UnlockListChangedEvent(iIndexEvent, False)
                    Return False
                End If
                RemoveAt(0)
            End While
            UnlockListChangedEvent(iIndexEvent, False)
            Return True
        End Function

        ''' <summary>
        ''' Supprime tous les éléments sélectionner contenus dans la collection de l'objet suivant le critère défini par la propriété <see cref="UpdatableDataEntity.EstPersistant"/>
        ''' </summary>
        Public Function DeleteAllSelected() As Boolean
            Dim iIndexEvent As Guid = LockListChangedEvent()
            Dim i As Integer = 0
            While i <= Count - 1
                Dim elt As UpdatableDataEntity = DirectCast(DirectCast(Items(i), [Object]), UpdatableDataEntity)
                If elt.Selected Then
                    'Supprimer un élément uniquement de la liste ne le supprime pas réellement de la base de données.
                    'Pour ce faire, il faut lancer la méthode de suppression alors on ne retire plus le seul élément de cette façon mais via la méthode Delete et on retire l'élément
                    'de la base miroir proprement.
                    If elt.Delete Then
                        RemoveAt(i)
                        ' RemoveAt shifts the next item into slot i, so i is stepped back to
                        ' examine it. With items A, B, C where A and B are selected, A is removed,
                        ' B moves to slot 0 and is checked next.
                        i -= 1
                    Else
                        ' Selected items removed before the failure stay removed; the item that
                        ' failed and those after it remain.
                        UnlockListChangedEvent(iIndexEvent, False)
                        Return False
                    End If

                End If
                i += 1
            End While
            UnlockListChangedEvent(iIndexEvent, False)
            Return True
        End Function

#Region "Save Data"
#Region "Properties"
        Private _IsDataSaving As Boolean

        ''' <summary>
        ''' true si vous êtes entrain de sauvegarder un objet de données.
        ''' </summary>
        ''' <remarks>Il se met à jour automatiquement suivant l'évènement <see cref="DataSaving"/>à true lorsque vous starter a enregistrer l'objet via <see cref="SaveToDatabase"/>
        ''' ou à false lorsque vous l'avez terminé via <see cref="DataSaved"/> ou <see cref="DataSaveError"/></remarks>
        <ComponentModel.Browsable(False)> _
        Public ReadOnly Property IsDataSaving() As Boolean
            Get
                Return _IsDataSaving
            End Get
        End Property
#End Region

#Region "Events"
        ''' <summary>
        ''' Evènement déclencher lors du processus de sauvegarde en base des données
        ''' </summary>
        Public Event DataSaving As EventHandler(Of UpdatableDataEntityEventArgs) Implements IUpdatableDataEntityCollection.DataSaving
        ''' <summary>
        ''' Déclencher lorsque l'on commence le processus de sauvegarde en base des données
        ''' </summary>
        Protected Overridable Sub OnDataSaving(e As UpdatableDataEntityEventArgs) Implements IUpdatableDataEntityCollection.OnDataSaving
            ' PropertyChanging is raised before the field changes and PropertyChanged after it,
            ' and only then the public event, so DataSaving listeners already see IsDataSaving at
            ' True.
            OnPropertyChanging("IsDataSaving")
            ' IsDataSaving follows each element's events, not the batch. In a save of three
            ' elements it goes to True and back to False three times, and reads False between
            ' elements.
            _IsDataSaving = True
            OnPropertyChanged("IsDataSaving")
            RaiseEvent DataSaving(Me, e)
        End Sub

        Public Event DataSaved As EventHandler(Of UpdatableDataEntityEventArgs) Implements IUpdatableDataEntityCollection.DataSaved
        Protected Overridable Sub OnDataSaved(e As UpdatableDataEntityEventArgs) Implements IUpdatableDataEntityCollection.OnDataSaved
            OnPropertyChanging("IsDataSaving")
            _IsDataSaving = False
            OnPropertyChanged("IsDataSaving")
            RaiseEvent DataSaved(Me, e)
        End Sub

        Public Event DataSaveError As EventHandler(Of UpdatableDataEntityEventArgs) Implements IUpdatableDataEntityCollection.DataSaveError
        Protected Overridable Sub OnDataSaveError(e As UpdatableDataEntityEventArgs) Implements IUpdatableDataEntityCollection.OnDataSaveError
            OnPropertyChanging("IsDataSaving")
            _IsDataSaving = False
            OnPropertyChanged("IsDataSaving")
            RaiseEvent DataSaveError(Me, e)
        End Sub
#End Region

#Region "Save Methods"

        ''' <summary>
        ''' Lance une exception parce qu'une des classes hérités de la classe courante veut bypasser la logique de sauvegarde
        ''' </summary>
        Protected Sub ThrowNoSaveToDatabaseSupportException()
            Throw New NotSupportedException(My.Resources.GallaTor_Objets_Core.BaseUpdatableDataEntityCollection_SavingNotSupported.ToFormat(Me.GetType.FullName))
        End Sub

        ''' <summary>
        ''' Sauvegarde en base de données tous les éléments de la liste
        ''' </summary>
        ''' <remarks>De type <typeparamref name="T"/> doit implémenter <see cref="IEntitySaveSupport"/></remarks>
        Public Function SaveToDatabase() As Boolean Implements IUpdatableDataEntityCollection.SaveToDatabase
            ' The check is made on T by interface full name, not on each element, so it throws
            ' before any transaction starts, even for an empty list.
            If GetType(T).GetInterface(GetType(IEntitySaveSupport).FullName) Is Nothing Then
                Throw New NotSupportedException(My.Resources.GallaTor_Objets_Core.BaseUpdatableDataEntityCollection_SavingNotSupported.ToFormat(Me.GetType.FullName, GetType(T).FullName, GetType(IEntitySaveSupport).FullName))
            End If

            ' With nothing changed, no transaction is opened and no save event is raised; the call
            ' counts as a success.
            If Not IsDirty Then Return True

            ' A transaction is opened here only when none is running. When the caller already
            ' holds one, this method neither commits nor rolls back, so the caller keeps ownership
            ' and decides the outcome of the whole batch.
            Dim bTransAlreadyOpen As Boolean = IsTransactionRunning
            If Not bTransAlreadyOpen Then
                BeginTransaction()
            End If

            'On sauvegarde les éléments modifiés
            For Each elt As T In ChangedItems()
                ' ChangedItems is built once, as a new list, before the loop starts, so items that
                ' change state during a save do not alter which elements this loop visits.
                Dim saveSupport As IEntitySaveSupport = DirectCast(DirectCast(elt, [Object]), IEntitySaveSupport)
                ' Each element's save events are relayed to this collection's DataSaving,
                ' DataSaved and DataSaveError while that element saves. They are detached right
                ' after, so repeated saves do not stack handlers on the same element.
                AddHandler saveSupport.DataSaving, AddressOf HandleDataSaving
                AddHandler saveSupport.DataSaved, AddressOf HandleDataSaved
                AddHandler saveSupport.DataSaveError, AddressOf HandleDataSaveError

                Dim bSaved As Boolean = saveSupport.SaveToDatabase()

                RemoveHandler saveSupport.DataSaving, AddressOf HandleDataSaving
                RemoveHandler saveSupport.DataSaved, AddressOf HandleDataSaved
                RemoveHandler saveSupport.DataSaveError, AddressOf HandleDataSaveError

                ' The loop stops at the first element that fails to save. Elements already saved
                ' in this call are undone only by the rollback of a transaction opened here;
                ' inside a caller's transaction they are left to that caller.
                If Not bSaved Then
                    If Not bTransAlreadyOpen Then
                        RollbackTransaction()
                    End If
                    Return False
                End If
            Next

            'Commit des mises à jours de la base
            If Not bTransAlreadyOpen Then
                ' ClearUselessObjects runs right after this commit. When the transaction belongs
                ' to the caller, it runs before that transaction is committed.
                CommitTransaction()
            End If

            'Suppression des objets supprimés de la liste de suppression
            ClearUselessObjects()
            Return True
        End Function

        Private Sub HandleDataSaving(sender As Object, e As UpdatableDataEntityEventArgs)
            OnDataSaving(e)
        End Sub

        Private Sub HandleDataSaved(sender As Object, e As UpdatableDataEntityEventArgs)
            OnDataSaved(e)
        End Sub

        Private Sub HandleDataSaveError(sender As Object, e As UpdatableDataEntityEventArgs)
            OnDataSaveError(e)
        End Sub
#End Region

#End Region

#End Region
    End Class
End Namespace
