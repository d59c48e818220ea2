Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports GallaTor.Data
Imports System.Runtime.Serialization
Imports GallaTor.Common
Imports System.Guid
Imports GallaTor.FastSerializer

Namespace GallaTor.Objets.Core
    <Serializable()> Public MustInherit Class BaseEntityCollection(Of T As BaseEntity)
        Inherits BindingList(Of T)
        Implements IEntityCollection
#Region "Constructors"
        ''' <summary>
        ''' Constructeur pour la classe de base <see>BaseEntityCollection</see>.
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New()
            Initialize()
        End Sub

        ''' <summary>
        ''' RemoveItem adds entries here. This class replaces the collection only through
        ''' Initialize.
        ''' </summary>
        Private _RemovedItems As Collection(Of T)
        Private _ItemSupportsNonParamConstructor As Boolean

        Private Sub Initialize()
            _ListChangedLockGuid = Guid.Empty
            _RemovedItems = New Collection(Of T)
            LectureSeule = False
            _SortDirection = ListSortDirection.Ascending
            _Sorted = False
            _IsDataLoading = False
            ' Unlocked means RaiseListChangedEvents is True and _ListChangedLockGuid is Empty. The
            ' lock methods keep these two in step.
            Me.RaiseListChangedEvents = True

            Dim tp As Type = GetType(T)
            ' GetConstructor(Type.EmptyTypes) finds only a public parameterless constructor. When
            ' none exists, AddNewCore throws, so grids cannot add rows.
            _ItemSupportsNonParamConstructor = (Not tp.IsPrimitive AndAlso tp.GetConstructor(Type.EmptyTypes) IsNot Nothing)
        End Sub

        ''' <summary>
        ''' Initialise la collection avec un IEnumerable(Of <typeparamref name="T" />) Cette methode est appelee dans le constructeur d'une classe de collection.
        ''' </summary>
        ''' <param name="queryResult">Le resultat de la requete</param>
        ''' <remarks></remarks>
        Protected Overridable Sub InitializeCollection(ByVal queryResult As IEnumerable(Of T))
            If queryResult Is Nothing Then Throw New ArgumentNullException("queryResult")
            Fill(True, queryResult)
        End Sub

#End Region

#Region "Serialize/Deserialize"

        ''' <summary>
        ''' Me.New runs Initialize and Deserialize runs it again, so restored state always starts
        ''' from empty fields.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New
            If info Is Nothing Then Throw New ArgumentNullException("info")
            Deserialize(info, context)
        End Sub

        <NonSerialized()> Private _HasReachedBaseDeserialize As Boolean
        Private Sub Deserialize(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            ' Set True only at the end of the base InternalDeserializeOwnedData. An override that
            ' does not call base makes the check below throw.
            _HasReachedBaseDeserialize = False

            Me.Initialize()

            Dim baseSerializationError As Boolean

            ' The whole payload is one byte array stored under the runtime type's full name.
            ' GetObjectData uses the same key, so renaming the type breaks previously saved data.
            Using Reader As New GallaTor.FastSerializer.SerializationReader(DirectCast(info.GetValue(Me.GetType.FullName, GetType(Byte())), Byte()))

                Me.InternalDeserializeOwnedData(Reader, context)

                ' Leftover bytes mean writer and reader overrides disagree on the field count or
                ' order.
                If Reader.BytesRemaining <> 0 Then baseSerializationError = True

            End Using

            ' Checked before the leftover-bytes test, so a skipped base call is reported first.
            If Not _HasReachedBaseDeserialize Then Throw New System.Runtime.Serialization.SerializationException(My.Resources.GallaTor_Objets_Core.SerializationException_UnreachedDeserialisationProcess_BaseEntityCollection.ToFormatInvariant(Me.GetType.FullName))
            If baseSerializationError Then Throw New System.Runtime.Serialization.SerializationException(My.Resources.GallaTor_Objets_Core.SerializationException_BitsError.ToFormatInvariant(Me.GetType.FullName))

        End Sub

        <NonSerialized()> Private _HasReachedBaseSerialize As Boolean
        <System.Security.SecurityCritical()> Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            If info Is Nothing Then Throw New ArgumentNullException("info")

            ' Same pattern as deserialization: an override of InternalSerializeOwnedData must
            ' reach the base method or the check below throws.
            _HasReachedBaseSerialize = False

            Using Writer As New GallaTor.FastSerializer.SerializationWriter

                Me.InternalSerializeOwnedData(Writer, context)

                info.AddValue(Me.GetType.FullName, Writer.ToArray())

            End Using

            If Not _HasReachedBaseSerialize Then Throw New System.Runtime.Serialization.SerializationException(My.Resources.GallaTor_Objets_Core.SerializationException_UnreachedSerialisationProcess_BaseEntityCollection.ToFormatInvariant(Me.GetType.FullName))

        End Sub

        ''' <summary>
        ''' Write order is a contract with InternalDeserializeOwnedData. An override must call this
        ''' base method and write its own data in the same position its read override expects, or
        ''' the stream is misread.
        ''' </summary>
        Protected Overridable Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            With writer

                'region "BindingList(Of T)"

                'L’attribut protege AllowNew ne se serialise pas car il est gere dans le constructeur.

                .WriteOptimized(Me.Items.Count)

                For Each Itm In Me.Items
                    .WriteObject(Itm)
                Next

                .Write(AllowEdit)
                .Write(AllowNew)
                .Write(AllowRemove)
                .Write(RaiseListChangedEvents)

                'L’attribut protege AddingNewHandler ne se serialise pas car il est gere dans le constructeur.

                'Les champs prives de la classe BindingList(Of T) ne peuvent pas se serialiser.

                'endregion

                'region "BaseEntityCollection(Of T)"

                If _RemovedItems Is Nothing Then
                    ' A null RemovedItems is written as count 0, so it is read back as an empty
                    ' collection.
                    .WriteOptimized(0)
                Else
                    .WriteOptimized(_RemovedItems.Count)

                    For Each ColTyp As T In _RemovedItems
                        .WriteObject(ColTyp)
                    Next
                End If

                .Write(_ItemSupportsNonParamConstructor)
                ' The lock key is persisted together with RaiseListChangedEvents. A collection
                ' saved while locked comes back locked, and only a holder of that same key can
                ' unlock it.
                .Write(_ListChangedLockGuid)
                .Write(LectureSeule)
                .Write(_Sorted)
                .WriteObject(CType(Tag, Object))
                ' The NonSerialized attribute only affects default field serialization. This value
                ' is carried by the custom stream anyway.
                .Write(_IsDataLoading)

                'endregion

            End With

            _HasReachedBaseSerialize = True

        End Sub

        ''' <summary>
        ''' Reads must mirror InternalSerializeOwnedData field for field, in the same order.
        ''' Items.Add goes straight to the inner list, so InsertItem, its hooks, the read-only check
        ''' and the Parent assignment are not run for restored items.
        ''' </summary>
        Protected Overridable Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            Dim objectCount As Integer

            With reader

                'region "BindingList(Of T)"

                'L’attribut protege AllowNew n est pas deserialise car il est gere dans le constructeur.

                objectCount = .ReadOptimizedInt32()

                For objectIndex As Integer = 1 To objectCount
                    ' DirectCast throws InvalidCastException if a stored object is not a T.
                    Me.Items.Add(DirectCast(.ReadObject(), T))
                Next

                AllowEdit = .ReadBoolean()
                AllowNew = .ReadBoolean()
                AllowRemove = .ReadBoolean()
                ' Restored as saved, so a collection saved while locked raises no ListChanged
                ' after loading.
                RaiseListChangedEvents = .ReadBoolean()

                'L’attribut protege AddingNewHandler n est pas deserialise car il est gere dans le constructeur.

                'region "BaseEntityCollection(Of T)"

                objectCount = .ReadOptimizedInt32()

                For objectIndex As Integer = 1 To objectCount
                    ' _RemovedItems is non-null here because Deserialize calls Initialize first.
                    _RemovedItems.Add(DirectCast(.ReadObject(), T))
                Next

                _ItemSupportsNonParamConstructor = .ReadBoolean()
                _ListChangedLockGuid = .ReadGuid()
                LectureSeule = .ReadBoolean()
                _Sorted = .ReadBoolean()
                Tag = DirectCast(.ReadObject(), Object)
                _IsDataLoading = .ReadBoolean()

                'endregion

            End With

            _HasReachedBaseDeserialize = True

        End Sub

#End Region

#Region "ICopyable(Of T)"
        Public Function Copy() As BaseEntityCollection(Of T)

            Using Stream As New System.IO.MemoryStream(1000)

                Dim Formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

                Formatter.Serialize(Stream, Me)

                ' Serialize leaves the position at the end of the stream. Deserialize reads from
                ' the current position, so the stream is rewound first.
                Stream.Seek(0, System.IO.SeekOrigin.Begin)

                Return DirectCast(Formatter.Deserialize(Stream), BaseEntityCollection(Of T))

            End Using

        End Function
#End Region

#Region "LecteurDonnees"

        Public Event DataProcessingEventOccured As EventHandler(Of DataProcessingEventArgs) Implements IDataProcessing.DataProcessingEventOccured
        Protected Overridable Sub OnDataProcessingEventOccured(ByVal e As DataProcessingEventArgs)
            RaiseEvent DataProcessingEventOccured(Me, e)
        End Sub

        Public Event BeginLoadData As EventHandler(Of BeginLoadDataEventArgs) Implements ILecteurDonnees.BeginLoadData
        ''' <summary>
        ''' Set before raising, so BeginLoadData handlers already see IsDataLoading True. Each
        ''' specific event is followed by the aggregate DataProcessingEventOccured.
        ''' </summary>
        Protected Overridable Sub OnBeginLoadData(ByVal e As BeginLoadDataEventArgs)
            _IsDataLoading = True
            RaiseEvent BeginLoadData(Me, e)
            OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.BeginLoadData, e))
        End Sub

        Public Event DataLoading As EventHandler(Of DataLoadingEventArgs) Implements ILecteurDonnees.DataLoading
        Protected Overridable Sub OnDataLoading(ByVal e As DataLoadingEventArgs)
            RaiseEvent DataLoading(Me, e)
            OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.DataLoading, e))
        End Sub

        Public Event EndLoadData As EventHandler(Of EndLoadDataEventArgs) Implements ILecteurDonnees.EndLoadData
        Protected Overridable Sub OnEndLoadData(ByVal e As EndLoadDataEventArgs)
            ' Cleared before raising, so EndLoadData handlers see IsDataLoading False.
            _IsDataLoading = False
            RaiseEvent EndLoadData(Me, e)
            OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.EndLoadData, e))
        End Sub

        <NonSerialized()> _
        Private _IsDataLoading As Boolean
        Public ReadOnly Property IsDataLoading() As Boolean Implements ICollectionNavigation.IsDataLoading
            Get
                Return _IsDataLoading
            End Get
        End Property

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1709:IdentifiersShouldBeCasedCorrectly", MessageId:="Nb")>
        Public Overridable Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal element As T, ByVal iPos As Integer, ByVal iNbElements As Integer, ByVal uid As System.Guid) Implements ILecteurDonnees(Of T).Fill
            If bClearCollectionBefore And iPos = 0 Then Me.Clear()
            If iPos = 0 Then OnBeginLoadData(New BeginLoadDataEventArgs(iNbElements, uid))
            ' If the list is already locked, this returns Empty and the unlock below is a no-op,
            ' so a lock held by the caller stays in place. The Clear above runs before this lock.
            Dim LockKey As Guid = LockListChangedEvent()
            ' iPos is zero-based here. The other Fill sends a one-based counter, so 3 elements
            ' report 0,1,2 here and 1,2,3 there.
            OnDataLoading(New DataLoadingEventArgs(iPos, iNbElements, uid))
            If element IsNot Nothing Then
                element = ProcessLoadingElement(element)
                If CheckElementLoading(element) Then Me.Add(element)
            End If
            UnlockListChangedEvent(LockKey)
            If iPos = (iNbElements - 1) Then OnEndLoadData(New EndLoadDataEventArgs(uid))
        End Sub

        Public Overridable Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal elements As IEnumerable(Of T)) Implements ILecteurDonnees(Of T).Fill
            If elements Is Nothing Then Throw New ArgumentNullException("elements")
            If bClearCollectionBefore Then Me.Clear()
            Dim Counter As Integer
            Dim processID As Guid = Guid.NewGuid
            ' An empty sequence raises neither BeginLoadData nor EndLoadData, but the Clear above
            ' has already run.
            If (elements.Count > 0) Then
                OnBeginLoadData(New BeginLoadDataEventArgs(elements.Count, processID))
                Counter = 0
            End If
            ' One lock covers the whole batch, so bound controls get no per-item ListChanged. The
            ' unlock sends a single Reset afterwards.
            Dim LockKey As Guid = LockListChangedEvent()
            Try
                For Each element As T In elements
                    If element IsNot Nothing Then
                        element = ProcessLoadingElement(element)
                        If CheckElementLoading(element) Then Me.Add(element)
                    End If
                    ' Nulls and elements rejected by CheckElementLoading are still counted, so
                    ' progress reaches elements.Count even when fewer items were added.
                    Counter += 1
                    OnDataLoading(New DataLoadingEventArgs(Counter, elements.Count, processID))
                Next
            Finally
                UnlockListChangedEvent(LockKey, True)
            End Try
            If (elements.Count > 0) Then OnEndLoadData(New EndLoadDataEventArgs(processID))
        End Sub

        ''' <summary>
        ''' Return False to skip an element. It is still counted in DataLoading progress.
        ''' </summary>
        Protected Overridable Function CheckElementLoading(ByVal element As T) As Boolean
            'Me règle d'affaire permet de faire le genre de chose suivant:
            'Prenons un treeview du genre listview et qui peut avoir des enfants. Dans les enfants peuvent apparaitre de la pagination.
            'Le principe c'est que quand on click sur le neuf images (voir à quoi ressemble un objet paginateur dans google) c'est que est affichee la suite.
            'Or l'objet Paginateur comprend l'index de la première image et de la dernière image à afficher. Pour éviter d'avoir à faire un setup de données complexe, il est
            'requis dans le lecteur de données que les objets Paginateur soient chargés.

            'Vous pouvez par exemple faire une implémentation de cette règle dans le lecteur de Données de la classe à implémenter.

            Return True
        End Function

        ''' <summary>
        ''' Called only for non-null elements. The returned instance is the one checked and added.
        ''' Returning Nothing makes the Add throw ArgumentNullException from InsertItem.
        ''' </summary>
        Protected Overridable Function ProcessLoadingElement(ByVal element As T) As T
            'Dans certaine implémentation, vous aurez besoin de qualifier l'état de l'objet.
            'Par exemple, on remarque le cas suivant. On charge une collection en mode code (avec CollectionLoader) Celui peut ensuite faire le lien avec la vue Collection (CollectionView)
            'Par exemple un DataGridView ou un autre control avec collection. Dans ce genre de cas, on est obligés d'initialiser l'objet Enabled de l'objet collectionView avec False.

            'Ainsi, Ce genre de tweaking en mode code peut être pris en charge dans la méthode ProcessLoadingElement quand element ne vaut pas Nothing.

            Return element

        End Function

#End Region

        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Protected Overridable Sub OnPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Event PropertyChanging(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangingEventArgs) Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
        Protected Overridable Sub OnPropertyChanging(ByVal propName As String)
            RaiseEvent PropertyChanging(Me, New PropertyChangingEventArgs(propName))
        End Sub

#Region "Event Lock"
        ''' <summary>
        ''' Indicateur de controle de lock du statut de l’envoi des evenements ListChanged.
        ''' </summary>
        ''' <value>
        ''' True indique qu’une cle de verouillage a ete emisse et que les evenements ListChanged ne sont pas envoyes.
        ''' </value>
        ''' <returns>Retourne True quand la collection est verrouillee.</returns>
        ''' <remarks>
        ''' Pour acquerir le jeton de verrouillage, usez de la methode
        ''' <see cref="LockListChangedEvent()">LockListChangedEvent()</see>.
        ''' pour le liberer la methode
        ''' <see cref="UnlockListChangedEvent(System.Guid)">UnlockListChangedEvent(ByVal lockkey As Guid)</see>.
        ''' </remarks>
        Public ReadOnly Property ListChangedIsLocked() As Boolean Implements ICollectionNavigation.ListChangedIsLocked
            Get
                ' Derived only from RaiseListChangedEvents. Setting that flag to False directly
                ' also reads as locked, with no key issued, and LockListChangedEvent then returns
                ' Empty.
                Return Not Me.RaiseListChangedEvents
            End Get
        End Property

        Protected Overrides Sub OnListChanged(ByVal e As System.ComponentModel.ListChangedEventArgs)
            MyBase.OnListChanged(e)
        End Sub

        ''' <summary>
        ''' Jeton de verrouillage de l’envoi des evenements ListChanged
        ''' </summary>
        ''' <remarks>
        ''' Note: Pourquoi implémenter un Guid plutôt qu’un entier
        ''' ou une chaine de caractères? Pendant un processus de lecture des
        ''' données de la collection qui peut prendre un certain temps, un thread
        ''' lit les données de la source externe des données et un autre thread
        ''' appelle la propriété Current mais cet appel est non-sollicité. Le
        ''' Guid est généré aléatoirement et le threa de lecture s’est
        ''' accordé les droits d’accès mais le second thread non-sollicité ne
        ''' peut pas acquérir l’accès. Le Guid est une meilleure garantie
        ''' d’accès exclusif que par exemple l’utilisation d’un entier.
        ''' </remarks>
        Private _ListChangedLockGuid As Guid

        ''' <summary>
        ''' Verrouille l’envoi des évènements ListChanged et retourne une
        ''' clef de verrou.
        ''' </summary>
        ''' <returns>
        ''' Une clef de verrou. NouvelleCleSecurisee, contient une valeur qui
        ''' n’est pas Empty en cas de reussite. Si l’opération échoue la
        ''' valeur retournee est Empty.
        ''' </returns>
        ''' <remarks>
        ''' Si l’evenement ListChanged est déjà verrouillé par un appelant
        ''' alors un appel à cette
        ''' methode ne verrouille rien (et ne provoque aucune exception). 
        ''' La clef de verrouillage permet de savoir si la 
        ''' la méthode est verrouillée ou pas.
        ''' Quand l’opération réussit, la clef de vérouillage est memorisée de sorte à ce qu’elle puisse être 
        ''' vérifiée ultérieurement lors des appels de la méthode
        ''' <see cref="GallaTor.Objets.Core.BaseEntityCollection(Of T).UnlockListChangedEvent(System.Guid)" />
        ''' </remarks>
        Public Function LockListChangedEvent() As Guid Implements ICollectionNavigation.LockListChangedEvent
            ' Locks only when events are on and no key is held. Otherwise Empty is returned, and
            ' passing Empty to UnlockListChangedEvent does nothing, so an outer lock survives
            ' nested Lock/Unlock pairs.
            If Me.RaiseListChangedEvents And _ListChangedLockGuid = Guid.Empty Then
                OnPropertyChanging("ListChangedIsLocked")
                Me.RaiseListChangedEvents = False
                OnPropertyChanged("ListChangedIsLocked")

                'La generation du Guid n’est effectuee que lorsque
                'l’opération de verrouillage peut reussir. La generation du Guid est un
                'processus lourd lorsqu’il est generé en grande quantité ce que
                'les appels de cette methode ont tendance à faire.
                Me._ListChangedLockGuid = NewGuid()

                Return _ListChangedLockGuid
            Else
                Return Guid.Empty
            End If
        End Function

        ''' <summary>
        ''' libere le jeton de verrouillage de l’envoi des evenements ListChanged, dans la condition 
        ''' ou lockkey est actif.
        ''' </summary>
        ''' <param name="lockKey">Clef de verrou</param>
        ''' <remarks>
        ''' Cette methode n’essaie pas de liberer la clef de verrou qui est 
        ''' fausse. c’est à dire qui n’est pas la clef de verrouillage qui 
        ''' verrouille (Memorisee par la methode 
        ''' <see cref="GallaTor.Objets.Core.BaseEntityCollection(Of T).LockListChangedEvent()" />
        ''' ). Passer 
        ''' une fausse clef n’a pas d’effet.
        ''' </remarks>
        Public Sub UnlockListChangedEvent(ByVal lockkey As Guid) Implements ICollectionNavigation.UnlockListChangedEvent
            UnlockListChangedEvent(lockkey, False)
        End Sub

        ''' <summary>
        ''' libère le jeton de verrouillage de l’envoi des événements ListChanged
        ''' </summary>
        ''' <param name="key">Clef de verrou</param>
        ''' <param name="bFireListChangedOnce">Si la valeur est True, alors l'evenement ListChanged est envoyé après que la collection a été deverouillé</param>
        ''' <remarks>
        ''' Cette methode n’essaie pas de liberer la clef de verrou qui est fausse. 
        ''' C’est à dire qui n’est pas la clef de verrouillage qui verrouille donc etat courrant
        ''' (Comme est stocké dans la methode 
        ''' <see cref="GallaTor.Objets.Core.BaseEntityCollection(Of T).LockListChangedEvent()" />
        ''' ). Passer une fausse clef n’a pas d’effet.
        ''' </remarks>
        Public Sub UnlockListChangedEvent(ByVal lockkey As Guid, ByVal bFireListChangedOnce As Boolean)
            'Le deverrouillage n’a lieu que si la collection est verrouillee
            'et que la clef passee est la clef de verrouillage memorisee.

            If lockkey = Guid.Empty Then
                ' An Empty key returns here before the Reset step. A nested caller whose
                ' LockListChangedEvent returned Empty gets no Reset even with bFireListChangedOnce
                ' True.
                Exit Sub
            End If

            ' With a key that does not match, nothing is unlocked. The Reset below is still sent
            ' if asked, and OnListChanged is called directly, so it reaches listeners even while
            ' another key holds the lock.
            If Not Me.RaiseListChangedEvents And _ListChangedLockGuid = lockkey Then
                OnPropertyChanging("ListChangedIsLocked")
                Me.RaiseListChangedEvents = True
                OnPropertyChanged("ListChangedIsLocked")

                'Reset la clef de verrouillage
                Me._ListChangedLockGuid = Guid.Empty
            End If

            If bFireListChangedOnce Then
                OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, 0))
            End If
        End Sub

#End Region

#Region "Liens de liaison primaire"

#Region "Methods from IList(Of T)"
        ''' <summary>
        ''' Creates a new object and adds it to the collection.
        ''' </summary>
        ''' <returns>The added object.  Otherwise, Nothing if the list cannot be updated.</returns>
        ''' <remarks>DO NOT MODIFY THE BEHAVIOR OF THIS METHOD.</remarks>
        Protected Overrides Function AddNewCore() As Object
            'Disponible avec IBindingList pour être lié à un DataGridView by the end-user 

            If Not _ItemSupportsNonParamConstructor Then Throw New NotSupportedException(My.Resources.GallaTor_Objets_Core.BaseEntityCollection_AddNewCore_NotSupportedException)
            ' The constructor check comes first, so a T without a public parameterless constructor
            ' throws NotSupportedException even on a read-only list. Nothing is added when the
            ' instance is not a T.
            CheckReadOnly()
            'Create a new object and add it to the collection.  FxCop may report error
            'CA2000 when this method is compiled.  That warning does not apply in this
            'case; ignore it.
            Dim item As T = TryCast(CreateInstance(Me.ItemType), T)
            If Not item Is Nothing Then Me.Add(item)

            Return item
        End Function

        Protected Overridable Function BeforeInsertItem(ByVal index As Integer, ByVal item As T) As Boolean
            Return True
        End Function

        Protected Overridable Sub AfterInsertItem(ByVal index As Integer, ByVal item As T)
        End Sub

        ''' <summary>
        ''' A False from BeforeInsertItem drops the item silently, so Add may return without adding.
        ''' Parent is set before the base insert, so ListChanged handlers already see it.
        ''' </summary>
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            CheckReadOnly()
            If Not BeforeInsertItem(index, item) Then Exit Sub
            item.Parent = Me
            MyBase.InsertItem(index, item)
            AfterInsertItem(index, item)
        End Sub

        Protected Overridable Function BeforeSetItem(ByVal index As Integer, ByVal item As T) As Boolean
            Return True
        End Function

        Protected Overridable Sub AfterSetItem(ByVal index As Integer, ByVal item As T)
        End Sub

        ''' <summary>
        ''' The item being replaced keeps its Parent and is not added to RemovedItems.
        ''' </summary>
        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As T)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            CheckReadOnly()
            If Not BeforeSetItem(index, item) Then Exit Sub
            item.Parent = Me
            MyBase.SetItem(index, item)
            AfterSetItem(index, item)
        End Sub

        Protected Overridable Function BeforeRemoveItem(ByVal index As Integer, ByVal item As T) As Boolean
            Return True
        End Function

        Protected Overridable Sub AfterRemoveItem(ByVal index As Integer, ByVal item As T)
        End Sub

        ''' <summary>
        ''' Items(index) throws for an index out of range. A null slot, or a veto from
        ''' BeforeRemoveItem, leaves the list unchanged. Base removal raises ListChanged before the
        ''' item is added to RemovedItems, so handlers do not see it there yet.
        ''' </summary>
        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Me.CheckReadOnly()
            Dim item As T = Me.Items(index)
            If item Is Nothing Then Exit Sub
            If Not BeforeRemoveItem(index, item) Then Exit Sub
            MyBase.RemoveItem(index)
            item.Parent = Nothing
            RemovedItems.Add(item)
            AfterRemoveItem(index, item)
        End Sub

        ''' <summary>
        ''' Removing one item at a time routes every item through RemoveItem, so each lands in
        ''' RemovedItems and raises its own ListChanged unless locked. MyBase.ClearItems then raises
        ''' a Reset.
        ''' </summary>
        Protected Overrides Sub ClearItems()
            CheckReadOnly()
            For Index As Integer = Me.Items.Count - 1 To 0 Step -1
                Me.RemoveAt(Index)
            Next
            MyBase.ClearItems()
        End Sub

        ''' <summary>
        ''' A null sequence is a no-op, unlike Fill, which throws. Each Add raises its own
        ''' ListChanged unless the list is locked.
        ''' </summary>
        Public Sub AddRange(ByVal elements As IEnumerable(Of T))
            If elements Is Nothing Then Exit Sub
            For Each CurrentElement As T In elements
                Me.Add(CurrentElement)
            Next
        End Sub
#End Region

#Region "Methods from INotifyPropertyChanged"
        Private _SortDirection As ListSortDirection
        Private _SortProperty As PropertyDescriptor
        Private _Sorted As Boolean

        ''' <summary>
        ''' Sorts the inner List(Of T) in place and always raises Reset, also when the inner list is
        ''' not a List(Of T). OnListChanged is called directly, so the Reset is sent even while the
        ''' list is locked.
        ''' </summary>
        Protected Overrides Sub ApplySortCore(ByVal prop As PropertyDescriptor, ByVal direction As ListSortDirection)
            'If the item list is null, (the original list may not necessarily be a Generic List) do nothing.
            Dim itemsList As List(Of T) = TryCast(Me.Items, List(Of T))
            If Not itemsList Is Nothing Then
                'Store the sort information.
                _SortDirection = direction
                _SortProperty = prop

                'Use a generic comparer to compare property values.
                Dim comparer As New PropertyComparer(Of T)(prop, direction)

                'Sort the items.
                itemsList.Sort(comparer)

                'Set the IsSorted flag to True.
                _Sorted = True
            Else
                'Indicate that the list is not sorted.
                _Sorted = False
            End If
            'Raise the ListChanged event to indicate that the collection changed.
            OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
        End Sub

        Protected Overrides ReadOnly Property SupportsSortingCore() As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides ReadOnly Property IsSortedCore() As Boolean
            Get
                Return _Sorted
            End Get
        End Property

        ''' <summary>
        ''' The previous order is not restored and no event is raised.
        ''' </summary>
        Protected Overrides Sub RemoveSortCore()
            _Sorted = False
            _SortProperty = Nothing
        End Sub

        Protected Overrides ReadOnly Property SortDirectionCore() As ListSortDirection
            Get
                Return _SortDirection
            End Get
        End Property

        Protected Overrides ReadOnly Property SortPropertyCore() As PropertyDescriptor
            Get
                Return _SortProperty
            End Get
        End Property

#End Region

#Region "Find(Of T)"
        ''' <summary>
        ''' Returns Nothing when no item matches.
        ''' </summary>
        Public Function Find(ByVal oPredicate As Predicate(Of T)) As T
            If oPredicate Is Nothing Then Throw New ArgumentNullException("oPredicate")
            For Index As Integer = 0 To Me.Items.Count - 1
                If oPredicate.Invoke(Me.Items(Index)) Then
                    Return Me.Items(Index)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The returned collection holds the same instances, and it is empty when nothing matches.
        ''' </summary>
        Public Function FindAll(ByVal oPredicate As Predicate(Of T)) As Collection(Of T)
            If oPredicate Is Nothing Then Throw New ArgumentNullException("oPredicate")
            'Note: j’utilise à dessein un collection et non pas une liste car seule Collection(Of T) garantit que la la liste retournée par FindAll
            'ne sera pas synchronisée avec la liste source de la vue de liaison via évènement. Or si la collection était synchronisée, on écraserait
            'la liste source par la cible lors de la liaison à un controle. (source= target). Ceci n’est pas souhaité.
            Dim FoundedCollection As New Collection(Of T)
            For Each currentItem As T In Me.Items
                If oPredicate.Invoke(currentItem) Then
                    FoundedCollection.Add(currentItem)
                End If
            Next
            Return FoundedCollection
        End Function

#End Region

#Region "Collection itemé déplaçable"
        ''' <summary>
        ''' Déplace un item dans <see cref="System.Collections.ObjectModel.Collection(Of T)" /> relativement aux autres objets de la collection. 
        ''' Utiliser la méthode pour classer les objets garderont leur ordonnancement même après un reload des données de la collection.
        ''' </summary>
        ''' <param name="item">Objet à déplacer dans la collection</param>
        ''' <param name="direction">Direction du déplacement</param>
        ''' <remarks></remarks>
        Public Overridable Sub MoveItem(ByVal item As T, ByVal direction As CollectionItemMovingDirection)

            If item Is Nothing Then Exit Sub
            If direction = CollectionItemMovingDirection.NoChange Then Exit Sub
            If Me.Items.Count <= 1 Then Exit Sub

            ' The position comes from ObjectId, not the reference. The passed instance is what
            ' gets inserted, taking the place of whichever item held that ObjectId.
            Dim ItemPosition As Integer = FindObjectIndexByGuid(item.ObjectId)
            If ItemPosition = -1 Then Exit Sub
            If ItemPosition = 0 And direction = CollectionItemMovingDirection.Previous Then Exit Sub
            If ItemPosition = Me.Items.Count - 1 And direction = CollectionItemMovingDirection.Next Then Exit Sub

            Select Case direction
                Case CollectionItemMovingDirection.Previous
                    ' Items.RemoveAt works on the inner list: RemoveItem is skipped, so nothing
                    ' goes to RemovedItems, and ItemDeleted is raised here for the removal.
                    ' MyBase.InsertItem then raises ItemAdded without this class's hooks,
                    ' read-only check or Parent assignment. With [A,B,C], B Next gives [A,C,B] and
                    ' B Previous gives [B,A,C].
                    Me.Items.RemoveAt(ItemPosition)
                    If Me.RaiseListChangedEvents Then OnListChanged(New ListChangedEventArgs(ListChangedType.ItemDeleted, ItemPosition))
                    MyBase.InsertItem(ItemPosition - 1, item)
                Case CollectionItemMovingDirection.Next
                    Me.Items.RemoveAt(ItemPosition)
                    If Me.RaiseListChangedEvents Then OnListChanged(New ListChangedEventArgs(ListChangedType.ItemDeleted, ItemPosition))
                    MyBase.InsertItem(ItemPosition + 1, item)
                Case CollectionItemMovingDirection.NoChange
                    '  Do nothing.
            End Select

        End Sub
#End Region

#Region "Tag"
        ''' <summary>
        ''' Written with WriteObject, so the value must be something the serialization writer can
        ''' store.
        ''' </summary>
        Public Property Tag() As Object
#End Region

#Region "UntypedCollection"

#Region "ToObjectArray"
        Public Function ToObjectArray() As Object() Implements IUntypedCollectionNavigation.ToObjectArray
            ' A snapshot array of the current items.
            Return Me.Items.ToArray()
        End Function
#End Region

#End Region

#End Region

#Region "CollectionNavigation"

#Region "Properties"

        ''' <summary>
        ''' CheckReadOnly blocks insert, set, remove, clear and AddNew. MoveItem and deserialization
        ''' write to the list without it.
        ''' </summary>
        Public Property LectureSeule() As Boolean Implements ICollectionNavigation.LectureSeule
        Private Sub CheckReadOnly()
            If LectureSeule Then Throw New NotSupportedException(My.Resources.GallaTor_Objets_Core.BaseEntityCollection_CheckReadOnly_NotSupportedException)
        End Sub

#Region "ItemType"
        ''' <summary>
        ''' Retoutne le type de données qui se trouvent dans la collection
        ''' </summary>
        ''' <value>Type de données de l’objet dans la collection</value>
        ''' <returns>Le type de données de l’objet dans la collection</returns>
        ''' <remarks>Utilisé notamment pour CreateInstance</remarks>
        Public ReadOnly Property ItemType() As Type Implements IUntypedCollectionNavigation.ItemType
            Get
                Return GetType(T)
            End Get
        End Property
#End Region

#Region "Count"
        ''' <summary>
        ''' Obtient le nombre d’éléments compris dans la collection.
        ''' </summary>
        ''' <value>Le nombre d’éléments de la collection</value>
        ''' <remarks></remarks>
        Public Shadows ReadOnly Property Count() As Integer Implements ICollectionNavigation.Count
            Get
                ' Returns the same value as the base Count; declared so it can implement
                ' ICollectionNavigation.Count.
                Return MyBase.Count
            End Get
        End Property
#End Region

#End Region

#Region "CollectionOperationDonnees"

#Region "Interface_ICollectionNavigation"

#Region "FindObjectByGuid"
        Public Function FindObjectByGuid(ByVal sId As String, ByVal bGetCopy As Boolean) As T Implements ICollectionOperationDonnees(Of T).FindObjectByGuid
            Dim IndexOfElement As Integer = Me.FindObjectIndexByGuid(sId)
            If IndexOfElement = -1 Then
                Return Nothing
            Else
                If bGetCopy Then
                    Return DirectCast(Me.Item(IndexOfElement).GetCopy(), T)
                Else
                    Return Me.Item(IndexOfElement)
                End If
            End If
        End Function


        Public Function UntypedFindObjectByGuid(ByVal sID As String, ByVal bGetCopy As Boolean) As Object Implements IUntypedCollectionOperationDonnees.UntypedFindObjectByGuid
            Return Me.FindObjectByGuid(sID, bGetCopy)
        End Function
#End Region

#Region "FindObjectIndexByGuid"
        Public Function FindObjectIndexByGuid(ByVal sId As String) As Integer Implements ICollectionNavigation.FindObjectIndexByGuid
            ' Linear scan; with duplicate ObjectIds the first match wins.
            If Me.Items.Count = 0 Then Return -1
            For i As Integer = 0 To Me.Items.Count - 1
                If Me.Items(i).ObjectId = sId Then
                    Return i
                End If
            Next
            Return -1
        End Function
#End Region

#Region "UpdateElement"
        ''' <summary>
        ''' Ajout adds without checking ObjectId, so duplicates can enter. The other actions act on
        ''' the first item with the same ObjectId, and it is the listed item, not the argument, that
        ''' goes to RemovedItems on Suppression. Any other action value changes nothing once the
        ''' item is found.
        ''' </summary>
        Public Sub UpdateElement(ByVal element As T, ByVal action As ActionRealiseSurObjet) Implements ICollectionOperationDonnees(Of T).UpdateElement
            If element Is Nothing Then Throw New ArgumentNullException("element")
            Dim IndexOfElement As Integer
            If action = ActionRealiseSurObjet.NonDefini Then
                Dim undefinedActionException As New UpdateEntityCollectionException(Of T)
                undefinedActionException.InitializeMessage(element, action)
                Throw undefinedActionException
            End If
            If action = ActionRealiseSurObjet.Ajout Then
                Me.Add(element)
            Else
                IndexOfElement = FindObjectIndexByGuid(element.ObjectId)
                If IndexOfElement = -1 Then
                    Dim notFoundException As New UpdateEntityCollectionException(Of T)
                    notFoundException.InitializeMessage(element, action)
                    Throw notFoundException
                End If
                If action = ActionRealiseSurObjet.Modification Then SetItem(IndexOfElement, element)
                If action = ActionRealiseSurObjet.Suppression Then Me.RemoveAt(IndexOfElement)
            End If
        End Sub
#End Region

#End Region

#Region "Interface_IUntypedCollectionOperationDonnees"

        Public Sub UntypedUpdateElement(ByVal element As Object, ByVal action As ActionRealiseSurObjet) Implements IUntypedCollectionOperationDonnees.UntypedUpdateElement
            ' A non-T argument throws InvalidCastException. Nothing passes the cast and then
            ' throws ArgumentNullException.
            UpdateElement(DirectCast(element, T), action)
        End Sub

#End Region

#End Region

#Region "IEntitySelection"

        Public ReadOnly Property NombreTotalSelectionne() As Integer Implements IEntitySelection.NombreTotalSelectionne
            Get
                ' Counts only current Items, not RemovedItems.
                Return (From elt In Me.Items Where elt.Selected).Count
            End Get
        End Property

        ''' <summary>
        ''' Selectionne tous les elements de la collection. 
        ''' Les événements de modification de la collection sont bloqués avant que les (Selected As Boolean) ne soient modifiés.
        ''' </summary>
        Public Sub SelectAll() Implements IEntitySelection.SelectAll
            ' Passes False, so no ListChanged lock is taken here.
            MajSelection(True, False)
        End Sub

        Public Sub SelectAll(ByVal bLockListChangedEvent As Boolean) Implements IEntitySelection.SelectAll
            MajSelection(True, bLockListChangedEvent)
        End Sub

        ''' <summary>
        ''' Deselectionne tous les elements de la collection. 
        ''' Les événements de modification de la collection sont bloqués avant que les (Selected As Boolean) ne soient modifiés.
        ''' </summary>
        Public Sub SelectNone() Implements IEntitySelection.SelectNone
            MajSelection(False, False)
        End Sub

        Public Sub SelectNone(ByVal bLockListChangedEvent As Boolean) Implements IEntitySelection.SelectNone
            MajSelection(False, bLockListChangedEvent)
        End Sub

        Private Sub MajSelection(ByVal value As Boolean, ByVal bLockListChangedEvent As Boolean)
            ' ActiveItems includes RemovedItems, so removed items are selected or cleared too.
            ' NombreTotalSelectionne counts only current Items: 3 items plus 1 removed gives 4
            ' selected and a count of 3.
            If Me.ActiveItems.Count = 0 Then Exit Sub
            OnPropertyChanging("NombreTotalSelectionne")
            If bLockListChangedEvent Then
                ' Returns Empty if already locked, and the unlock below then does nothing. The
                ' unlock sends no Reset.
                Dim LockKey As Guid = Me.LockListChangedEvent()
                For Each Element As T In Me.ActiveItems
                    Element.Selected = value
                Next
                Me.UnlockListChangedEvent(LockKey)
            Else
                For Each Element As T In Me.ActiveItems
                    Element.Selected = value
                Next
            End If
            OnPropertyChanged("NombreTotalSelectionne")
        End Sub

#Region "SelectedItems"
        ''' <summary>
        ''' Obtient une liste des elements selectionnes
        ''' </summary>
        ''' <value>La liste des elements selectionnes</value>
        ''' <returns>La liste des elements selectionnes</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SelectedItems() As Collection(Of T) Implements IEntitySelection.SelectedItems
            Get
                ' Snapshot; later selection changes are not reflected in it.
                Return New Collection(Of T)((From elt As T In Me.Items Where elt.Selected = True).ToList())
            End Get
        End Property
#End Region

#Region "UntypedSelectedItems"
        Public ReadOnly Property UntypedSelectedItems() As System.Collections.ICollection Implements IUntypedEntitySelection.UntypedSelectedItems
            Get
                Return Me.SelectedItems()
            End Get
        End Property
#End Region


#End Region

#Region "IEntityInstanceAndState"

#Region "RemovedItems"
        ''' <summary>
        ''' Obtient les elements supprimes de la collection.
        ''' </summary>
        ''' <value>Une collection reprenant les elements supprimes</value>
        ''' <returns>Une collection reprenant les elements supprimes</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RemovedItems() As Collection(Of T) Implements ICollectionEtatInstance(Of T).RemovedItems
            Get
                If _RemovedItems Is Nothing Then _RemovedItems = New Collection(Of T)
                Return _RemovedItems
            End Get
        End Property

        Public ReadOnly Property UntypedRemovedItems() As System.Collections.ICollection Implements IUntypedCollectionEtatInstance.UntypedRemovedItems
            Get
                Return Me.RemovedItems
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Obtient les elements actifs de la collection.
        ''' </summary>
        ''' <value>Une collection reprenant les elements actifs</value>
        ''' <returns>Une collection reprenant les elements actifs</returns>
        ''' <remarks>
        ''' La concatenation des elements actifs avec les elements supprimés ne donne pas nécessairement les elements originaux mais les elements dans leur état courrant.
        ''' </remarks>
        Public Overridable ReadOnly Property ActiveItems() As Collection(Of T) Implements ICollectionEtatInstance(Of T).ActiveItems
            Get
                ' New collection on each call: current items first, then RemovedItems, with
                ' duplicates dropped by Union using T's default equality.
                Return New Collection(Of T)(Me.Items.Select(Function(elt) elt).Union(Me.RemovedItems.Select(Function(elt) elt)).ToList)
            End Get
        End Property

#Region "UntypedActiveItems"

        Public ReadOnly Property UntypedActiveItems() As System.Collections.ICollection Implements IUntypedCollectionEtatInstance.UntypedActiveItems
            Get

                Return Me.ActiveItems

            End Get
        End Property
#End Region

#End Region

#End Region

    End Class
End Namespace
