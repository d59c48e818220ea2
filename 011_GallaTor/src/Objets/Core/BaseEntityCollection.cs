/*
 * Keeps an ordered list of BaseEntity items for data binding and remembers every item taken out of
 * it, so callers can still reach removed entities alongside the live ones. All inserts,
 * replacements and removals pass through overridden BindingList hooks. These hooks check the
 * read-only flag, set or clear each item's Parent, and call virtual Before/After methods. Loading
 * goes through the Fill methods, which raise begin, progress and end events and hold ListChanged
 * notifications behind a Guid-keyed lock. The whole state, including removed items and flags, is
 * written to one byte array by the FastSerializer writer and read back in the same field order.
 * Copy uses this same round trip.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using GallaTor.Data;
using GallaTor.Extensions;
using GallaTor.FastSerializer;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Classe abstraite de collection d'entités. Permet le support de l'affichage
    /// en mode liste des entités.<br />
    /// Quelques règles à respecter dans les descendants de cette classe:
    /// <ul>
    /// <li>Les descendants de cette classe devraient être serializables en format binaire</li>
    /// </ul>
    /// </summary>
    /// <typeparam name="T">Type de l'entité de la collection</typeparam>
    [Serializable]
    public abstract class BaseEntityCollection<T> : BindingList<T>, IEntityCollection, IDataLoading, IDataProcessingBasicEvent, ISerializable, INotifyPropertyChanged, INotifyPropertyChanging
        where T: BaseEntity
    {
        #region Globales

        /// <summary>
        /// Cleared before serializing and set only at the very end of the base
        /// InternalSerializeOwnedData, so GetObjectData can tell when an override did not call down
        /// to the base. It is not part of the stream.
        /// </summary>
        [NonSerialized]
        private bool _hasReachedBaseSerialize;

        /// <summary>
        /// Same check for reading: set only by the base InternalDeserializeOwnedData and tested by
        /// Deserialize once the reader is done.
        /// </summary>
        [NonSerialized]
        private bool _hasReachedBaseDeserialize;

        /// <summary>
        /// Entities removed through RemoveItem, kept after removal; serialized after the live items
        /// and merged into ActiveItems.
        /// </summary>
        private Collection<T> _removedItems;
        /// <summary>
        /// Tells AddNewCore whether an item can be created without arguments; worked out in
        /// Initialize and then overwritten by the value in the stream on deserialization.
        /// </summary>
        private bool _itemSupportsNonParamConstructor;
        private bool _sorted;
        /// <summary>
        /// Sort direction and property are not written by InternalSerializeOwnedData, so after
        /// deserialization they hold the Initialize values even when _sorted comes back true.
        /// </summary>
        [NonSerialized] private ListSortDirection _sortDirection;
        [NonSerialized] private PropertyDescriptor _sortProperty;
        private bool _isDataLoading;
        /// <summary>
        /// Key of the current ListChanged lock; Guid.Empty means nobody holds the lock.
        /// </summary>
        private Guid _listChangedLockGuid;

        #endregion

        #region Initialisations

        protected BaseEntityCollection()
        {
            // Every constructor goes through here, including the deserialization constructor,
            // which chains to this one.
            Initialize();
        }

        private void Initialize()
        {
            _listChangedLockGuid = Guid.Empty;
            _removedItems = new Collection<T>();
            LectureSeule = false;
            _sortDirection = ListSortDirection.Ascending;
            _sorted = false;
            _isDataLoading = false;
            RaiseListChangedEvents = true;

            Type itemType = typeof(T);
            // True only when T exposes a public parameterless constructor, because GetConstructor
            // with EmptyTypes searches public instance constructors.
            _itemSupportsNonParamConstructor = !itemType.IsPrimitive && (itemType.GetConstructor(Type.EmptyTypes) != null);
        }

        /// <summary>
        /// Fills the collection from a query result in one batch, clearing it first, so the load
        /// events fire once for the whole result. A null result throws before anything is cleared.
        /// </summary>
        protected virtual void InitializeCollection(IEnumerable<T> queryResult)
        {
            if (queryResult == null)
            {
                throw new ArgumentNullException("queryResult");
            }

            Fill(true, queryResult);
        }

        #endregion

        #region Serializations

        /// <summary>
        /// Deserialization entry point used by the formatter and by Copy; Copy finds it by
        /// reflection, so derived classes need a constructor with this signature.
        /// </summary>
        protected BaseEntityCollection(SerializationInfo info, StreamingContext context) : this()
        {
            if (info == null) 
            { 
                throw new ArgumentNullException("info"); 
            }
            
            Deserialize(info, context);
        }

        private void Deserialize(SerializationInfo info, StreamingContext context)
        {
            bool bBitsErreur = false;

            _hasReachedBaseDeserialize = false;

            // Resets the fields again, giving an empty RemovedItems and default flags before the
            // stream values replace them.
            Initialize();

            // The whole state sits under one key, the runtime type's full name, so the reading
            // type must match the type that wrote it.
            using (SerializationReader reader = new SerializationReader((byte[])info.GetValue(GetType().FullName, typeof(byte[]))))
            {
                InternalDeserializeOwnedData(reader, context);

                // Bytes left over mean the write and read overrides disagree on layout; the error
                // is raised only after the reader is disposed.
                if (reader.BytesRemaining != 0)
                {
                    bBitsErreur = true;
                }
            }

            // The missing-base check comes first, so an override that skipped the base call
            // reports that error rather than the leftover-bytes one.
            if (!_hasReachedBaseDeserialize)
            {
                throw new SerializationException(CB_Objets_Core.SerializationException_UnreachedDeserialisationProcess_BaseEntityCollection.ToFormatInvariant(GetType().FullName));
            }
            else if (bBitsErreur)
            {
                throw new SerializationException(CB_Objets_Core.SerializationException_BitsError.ToFormatInvariant(GetType().FullName));
            }
        }
        
        [System.Security.SecurityCritical]
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if(info == null)
            {
                throw new ArgumentNullException("info");
            }

            _hasReachedBaseSerialize = false;

            using (SerializationWriter writer = new SerializationWriter())
            {
                InternalSerializeOwnedData(writer, context);
                // ToArray is taken inside the using block, before the writer is disposed.
                info.AddValue(GetType().FullName, writer.ToArray());
            }
 
            // Raised after the bytes have already been added to info, so a failing call still
            // leaves an entry there.
            if (!_hasReachedBaseSerialize)
            {
                throw new SerializationException(CB_Objets_Core.SerializationException_UnreachedSerialisationProcess_BaseEntityCollection.ToFormatInvariant(GetType().FullName));
            }
        }
        
        /// <summary>
        /// Stream layout: item count, items, the three Allow flags, RaiseListChangedEvents,
        /// removed-item count and items, constructor flag, lock Guid, LectureSeule, _sorted, Tag,
        /// _isDataLoading. Overrides must call this base and append their own fields after it, and
        /// the read side must follow exactly the same order.
        /// </summary>
        protected virtual void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            if (writer == null)
            {
                throw new ArgumentNullException("writer");
            }

            writer.WriteOptimized(Items.Count);

            foreach (T obj in Items)
            {
                writer.WriteObject(obj);
            }
            
            writer.Write(AllowEdit);
            writer.Write(AllowNew);
            writer.Write(AllowRemove);
            writer.Write(RaiseListChangedEvents);

            // A null list is written as a count of zero, so the reader's loop stays aligned with
            // the stream.
            if (_removedItems == null)
            {
                writer.WriteOptimized(0);
            }
            else
            {
                writer.WriteOptimized(_removedItems.Count);
                foreach (T obj in _removedItems)
                {
                    writer.WriteObject(obj);
                }
            }

            writer.Write(_itemSupportsNonParamConstructor);
            writer.Write(_listChangedLockGuid);
            writer.Write(LectureSeule);
            writer.Write(_sorted);
            // Tag goes through WriteObject because it may hold any object type or null.
            writer.WriteObject(Tag);
            writer.Write(_isDataLoading);

            // Set last, so it is true only when every base field above has been written without an
            // exception.
            _hasReachedBaseSerialize = true;
        }

        /// <summary>
        /// Mirror of InternalSerializeOwnedData; each read must match the corresponding write in
        /// type and position.
        /// </summary>
        protected virtual void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            if (reader == null)
            {
                throw new ArgumentNullException("reader");
            }

            int count;

            count = reader.ReadOptimizedInt32();

            // Items are appended straight to Items, which bypasses InsertItem. Parent is not
            // reassigned, the read-only check is skipped and no ListChanged is raised.
            for (int i = 1; i <= count; i++)
            {
                Items.Add((T) reader.ReadObject());
            }

            AllowEdit = reader.ReadBoolean();
            AllowNew = reader.ReadBoolean();
            AllowRemove = reader.ReadBoolean();
            RaiseListChangedEvents = reader.ReadBoolean();

            count = reader.ReadOptimizedInt32();

            for (int i = 1; i <= count; i++)
            {
                // _removedItems is never null here because Deserialize calls Initialize before
                // reading.
                _removedItems.Add((T)reader.ReadObject());
            }

            _itemSupportsNonParamConstructor = reader.ReadBoolean();
            _listChangedLockGuid = reader.ReadGuid();
            // LectureSeule is restored after the items are loaded, so a read-only collection can
            // still be rebuilt.
            LectureSeule = reader.ReadBoolean();
            _sorted = reader.ReadBoolean();
            Tag = reader.ReadObject();
            _isDataLoading = reader.ReadBoolean();

            // Set only after every base field has been read, which lets Deserialize detect an
            // override that skipped this call.
            _hasReachedBaseDeserialize = true;
        }

        #endregion

        #region Autres méthodes

        /// <summary>
        /// Crée une copie exacte de cet objet
        /// </summary>
        /// <returns>La copie</returns>
        public BaseEntityCollection<T> Copy()
        {
            // Builds the copy by serializing this instance and constructing a new one of the same
            // runtime type from the resulting SerializationInfo.
            BaseEntityCollection<T> returnVal;
            SerializationInfo info = new SerializationInfo(GetType(), new FormatterConverter());
            StreamingContext context = new StreamingContext(StreamingContextStates.Clone);
            GetObjectData(info, context);
            // NonPublic is included in the binding flags so the protected (info, context)
            // constructor can be found. If a derived type lacks that constructor, Activator
            // throws.
            returnVal = (BaseEntityCollection<T>)Activator.CreateInstance(GetType(), BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { info, context }, null);
            return returnVal;
        }

        #endregion

        #region Gestion des événements personalisés

        public event EventHandler<DataProcessingEventArgs> DataProcessingEventOccured;

        /// <summary>
        /// Single event that relays the three load events, each tagged with its
        /// DataProcessingEventType and carrying the original arguments.
        /// </summary>
        protected virtual void OnDataProcessingEventOccured(DataProcessingEventArgs e)
        {
            DataProcessingEventOccured?.Invoke(this, e);
        }
        public event EventHandler<BeginLoadDataEventArgs> BeginLoadData;

        protected virtual void OnBeginLoadData(BeginLoadDataEventArgs e)
        {
            // Set before the handlers run, so IsDataLoading already reads true inside
            // BeginLoadData handlers.
            _isDataLoading = true;

            BeginLoadData?.Invoke(this, e);

            OnDataProcessingEventOccured(new DataProcessingEventArgs(DataProcessingEventType.BeginLoadData, e));
        }

        public event EventHandler<DataLoadingEventArgs> DataLoading;

        /// <summary>
        /// Raised once per element by the Fill methods; the specific event fires first, then the
        /// relay.
        /// </summary>
        protected virtual void OnDataLoading(DataLoadingEventArgs e)
        {
            DataLoading?.Invoke(this, e);

            OnDataProcessingEventOccured(new DataProcessingEventArgs(DataProcessingEventType.DataLoading, e));
        }

        public event EventHandler<EndLoadDataEventArgs> EndLoadData;

        protected virtual void OnEndLoadData(EndLoadDataEventArgs e)
        {
            // Cleared before the handlers run, so EndLoadData handlers see IsDataLoading as false.
            _isDataLoading = false;
            EndLoadData?.Invoke(this, e);

            OnDataProcessingEventOccured(new DataProcessingEventArgs(DataProcessingEventType.EndLoadData, e));
        }
        
        /// <summary>
        /// True between OnBeginLoadData and OnEndLoadData. It is also serialized, so it keeps its
        /// value through Copy.
        /// </summary>
        public bool IsDataLoading
        {
            get { return _isDataLoading; }
        }

        /// <summary>
        /// Permet de remplir cette collection avec cette entité.
        /// </summary>
        /// <param name="bClearCollectionBefore">Si le drapeau est à True, on vide d'abord la collection
        /// avant de remplir les éléments. Usage typique: en début de remplissage de la collection.</param>
        /// <param name="element">Élément du remplissage</param>
        /// <param name="iPos">Position de l'élément dans le remplissage</param>
        /// <param name="iNbElements">Nombre d'éléments dans le remplissage</param>
        /// <param name="uid">Identifiant unique</param>
        public virtual void Fill(bool bClearCollectionBefore, T element, int iPos, int iNbElements, Guid uid)
        {
            // Element-by-element fill driven by the caller. iPos 0 opens the load and iPos equal
            // to iNbElements minus one closes it. With iNbElements 3 and calls at iPos 0, 1 and 2,
            // the clear and BeginLoadData happen at 0 and EndLoadData at 2. With iNbElements 1, a
            // single call does all three.
            if((bClearCollectionBefore) && (iPos == 0))
            {
                Clear();
            }

            if (iPos == 0)
            {
                OnBeginLoadData(new BeginLoadDataEventArgs(iNbElements, uid));
            }

            // Returns Guid.Empty when a lock is already held, for example by an outer caller; the
            // matching unlock below then does nothing and the outer lock stays in place.
            Guid lockGuid = LockListChangedEvent();

            // Unlike the batch Fill, the position reported here is the caller's zero-based iPos.
            OnDataLoading(new DataLoadingEventArgs(iPos, iNbElements, uid));

            if (element != null)
            {
                // A null element skips processing and adding, but still counts toward the start
                // and end positions.
                element = ProcessLoadingElement(element);
                if(CheckElementLoading(element))
                {
                    Add(element);
                }
            }

            // Unlocks without raising Reset, so bindings are not refreshed for each element.
            UnlockListChangedEvent(lockGuid);

            if (iPos == (iNbElements - 1))
            {
                OnEndLoadData(new EndLoadDataEventArgs(uid));
            }
        }

        /// <summary>
        /// Permet de remplir cette collection avec cette entité.
        /// </summary>
        /// <param name="bClearCollectionBefore">Si le drapeau est à True, on vide d'abord la collection
        /// avant de remplir les éléments. Usage typique: en début de remplissage de la collection.</param>
        /// <param name="elements">Collection à utiliser pour le remplissage</param>
        public virtual void Fill(bool bClearCollectionBefore, IEnumerable<T> elements)
        {
            // Batch fill from a sequence. The sequence is enumerated several times, once by Any,
            // once by the foreach and once by Count on every step, so it should be repeatable and
            // not costly to enumerate.
            if (elements == null)
            {
                throw new ArgumentNullException("elements");
            }

            if (bClearCollectionBefore)
            {
                Clear();
            }

            int i = 0;
            Guid uid = Guid.NewGuid();

            // An empty sequence raises neither BeginLoadData nor EndLoadData, although the
            // lock/unlock and its Reset still happen.
            if (elements.Any())
            {
                OnBeginLoadData(new BeginLoadDataEventArgs(elements.Count(), uid));
                i = 0;
            }

            // ListChanged is suppressed for the whole batch; the unlock then raises a single
            // Reset, even when an Add throws.
            Guid lockGuid = LockListChangedEvent();

            try
            {
                foreach (var element in elements)
                {
                    if (element != null)
                    {
                        T processedElements = ProcessLoadingElement(element);

                        if (CheckElementLoading(processedElements))
                        {
                            Add(processedElements);
                        }
                    }

                    // The counter also advances for null or rejected elements, so progress follows
                    // the source, not the items added.
                    i++;

                    // Progress is one-based here. With three elements, DataLoading reports 1, 2
                    // and 3 out of 3.
                    OnDataLoading(new DataLoadingEventArgs(i, elements.Count(), uid));
                }
            }
            finally
            {
                UnlockListChangedEvent(lockGuid, true);
            }

            // EndLoadData is raised only after the unlock and its Reset, so handlers see the
            // refreshed list.
            if(elements.Any())
            {
                OnEndLoadData(new EndLoadDataEventArgs(uid));
            }
        }

        /// <summary>
        /// Filter hook called after ProcessLoadingElement; returning false drops the element
        /// silently.
        /// </summary>
        protected virtual bool CheckElementLoading(T element)
        {
            return true;
        }

        /// <summary>
        /// Lets a derived class transform or replace each loaded element; the value it returns is
        /// what gets checked and added.
        /// </summary>
        protected virtual T ProcessLoadingElement(T element)
        {
            return element;
        }

        #endregion

        #region Gestion du databinding

        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Raised for ListChangedIsLocked around lock changes and for NombreTotalSelectionne around
        /// selection updates.
        /// </summary>
        protected virtual void OnPropertyChanged(String propName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propName));
        }

        public event PropertyChangingEventHandler PropertyChanging;
        protected virtual void OnPropertyChanging(String propName)
        {
            PropertyChanging?.Invoke(this, new PropertyChangingEventArgs(propName));
        }
        
        /// <summary>
        /// Renvoie si les listchangedevents sont verouillés ou non
        /// </summary>
        public bool ListChangedIsLocked
        {
            // Follows RaiseListChangedEvents directly, so setting that property outside the lock
            // methods also changes this value.
            get { return !(RaiseListChangedEvents); }
        }

        /// <summary>
        /// Lance un event ListChanged
        /// </summary>
        /// <param name="e">Information sur l'action opérée</param>
        protected override void OnListChanged(ListChangedEventArgs e)
        {
            // Passes straight through to BindingList; Fill, UnlockListChangedEvent, ApplySortCore
            // and MoveItem call it directly to raise their own notifications.
            base.OnListChanged(e);
        }

        /// <summary>
        /// Vérouille les listchangedevents
        /// </summary>
        public Guid LockListChangedEvent()
        {
            // Hands out a lock only when events are enabled and no key is held. Any other caller
            // gets Guid.Empty, so only the outermost caller of nested locks can re-enable events.
            if((RaiseListChangedEvents) & (_listChangedLockGuid == Guid.Empty))
            {
                OnPropertyChanging("ListChangedIsLocked");
                RaiseListChangedEvents = false;
                OnPropertyChanged("ListChangedIsLocked");
                _listChangedLockGuid = Guid.NewGuid();
                return _listChangedLockGuid;
            }
            else
            {
                return Guid.Empty;
            }
        }

        /// <summary>
        /// Dévérouille les listchangedevents
        /// </summary>
        /// <param name="lockkey">L'identifiant unique de vérouillage que l'on veut dévérouiller</param>
        public void UnlockListChangedEvent(Guid lockkey)
        {
            UnlockListChangedEvent(lockkey, false);
        }

        /// <summary>
        /// Dévérouille les listchangedevents
        /// </summary>
        /// <param name="lockkey">L'identifiant unique de vérouillage que l'on veut dévérouiller</param>
        /// <param name="bFireListChangedOnce">Si on doit envoyé un événement ListChanged après le dévérouillage</param>
        public void UnlockListChangedEvent(Guid lockkey, bool bFireListChangedOnce)
        {
            // An empty key means this caller never obtained the lock; returning here also skips
            // the optional Reset.
            if ((lockkey == Guid.Empty))
            {
                return;
            }

            // Events are re-enabled only by the key that disabled them; a stale or foreign key
            // leaves the lock in place.
            if ((!RaiseListChangedEvents) & (_listChangedLockGuid == lockkey))
            {
                OnPropertyChanging("ListChangedIsLocked");
                RaiseListChangedEvents = true;
                OnPropertyChanged("ListChangedIsLocked");
                _listChangedLockGuid = Guid.Empty;
            }

            // The Reset is raised whenever a non-empty key is passed, even if it did not match the
            // current lock.
            if(bFireListChangedOnce)
            {
                OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, 0));
            }
        }

        /// <summary>
        /// Backs BindingList.AddNew. It throws when T has no public parameterless constructor, then
        /// applies the read-only check before creating anything.
        /// </summary>
        protected override object AddNewCore()
        {
            if (!_itemSupportsNonParamConstructor)
            {
                throw new NotSupportedException(CB_Objets_Core.BaseEntityCollection_AddNewCore_NotSupportedException);
            }

            CheckReadOnly();

            // If the created object is not a T, nothing is added and null is returned to AddNew.
            T item = this.ItemType.CreateInstance() as T;
            if (item != null)
            {
                Add(item);
            }
            return item;
        }

        /// <summary>
        /// Veto hook: returning false makes InsertItem skip the insert without raising an error or
        /// any notification.
        /// </summary>
        protected virtual bool BeforeInsertItem(int index, T item)
        {
            return true;
        }

        protected virtual void AfterInsertItem(int index, T item)
        {

        }

        /// <summary>
        /// Every Add and Insert ends up here. Null throws, a read-only collection throws, and the
        /// hook may cancel the insert.
        /// </summary>
        protected override void InsertItem(int index, T item)
        {
            if (item == null)
            {
                throw new ArgumentNullException("item");
            }

            CheckReadOnly();

            if (!BeforeInsertItem(index, item))
            {
                return;
            }

            // Parent is set before the base insert, so ItemAdded handlers already see the owner.
            item.Parent = this;

            base.InsertItem(index, item);
            // Runs after BindingList has raised ItemAdded, if events are enabled.
            AfterInsertItem(index, item);
        }

        protected virtual bool BeforeSetItem(int index, T item)
        {
            return true;
        }

        protected virtual void AfterSetItem(int index, T item)
        {

        }

        /// <summary>
        /// Replacement path used by the indexer and by UpdateElement for modifications. The
        /// replaced item keeps its Parent and is not added to RemovedItems.
        /// </summary>
        protected override void SetItem(int index, T item)
        {
            if (item == null)
            {
                throw new ArgumentNullException("item");
            }

            CheckReadOnly();

            if (!BeforeSetItem(index, item))
            {
                return;
            }

            // The new item takes this collection as its Parent before the base replacement
            // notifies listeners.
            item.Parent = this;

            base.SetItem(index, item);
            AfterSetItem(index, item);
        }

        protected virtual bool BeforeRemoveItem(int index, T item)
        {
            return true;
        }

        protected virtual void AfterRemoveItem(int index, T item)
        {

        }

        /// <summary>
        /// Removal path for Remove, RemoveAt and ClearItems. The read-only check comes first, and
        /// an out-of-range index throws when Items is read.
        /// </summary>
        protected override void RemoveItem(int index)
        {
            CheckReadOnly();

            // A null slot is skipped without error or notification.
            T item = Items[index];

            if (item == null)
            {
                return;
            }

            if (!BeforeRemoveItem(index, item))
            {
                return;
            }

            base.RemoveItem(index);

            // Parent is cleared only after the base removal, so ItemDeleted handlers still see it
            // set on the item.
            item.Parent = null;

            // Removed items are kept so ActiveItems can still reach them; nothing here ever
            // removes an entry from RemovedItems.
            RemovedItems.Add(item);

            AfterRemoveItem(index, item);
        }

        protected override void ClearItems()
        {
            CheckReadOnly();

            // Items are removed one at a time through RemoveItem so each one lands in RemovedItems
            // and gets its Parent cleared. An item rejected by BeforeRemoveItem is left to
            // base.ClearItems.
            for (int index = Items.Count - 1; index >= 0; index--)
            {
                RemoveAt(index);
            }

            // Empties whatever RemoveItem left behind, then lets BindingList raise its Reset
            // notification.
            base.ClearItems();
        }

        /// <summary>
        /// A null sequence is ignored, but each element goes through Add and InsertItem, so a null
        /// element inside it still throws.
        /// </summary>
        public void AddRange(IEnumerable<T> elements)
        {
            if (elements == null)
            {
                return;
            }
            foreach (T element in elements)
            {
                Add(element);
            }
        }

        #endregion

        #region IEntityCollection Members

        /// <summary>
        /// Recreated lazily if the field is null, so callers always get a list back.
        /// </summary>
        public Collection<T> RemovedItems
        {
            get { return _removedItems ?? (_removedItems = new Collection<T>()); }
        }

        public ICollection UntypedRemovedItems
        {
            get { return RemovedItems; }
        }

        /// <summary>
        /// Returns a new snapshot of the live items whose Selected flag is true; removed items are
        /// not included and later changes do not affect it.
        /// </summary>
        public Collection<T> SelectedItems
        {
            get
            {
                IEnumerable<T> items = from T elt in Items where elt.Selected select elt;
                return new Collection<T>(items.ToList());
            }
        }

        public ICollection UntypedSelectedItems
        {
            get { return SelectedItems; }
        }

        /// <summary>
        /// Live items followed by removed items, combined with LINQ Union, so an entity present in
        /// both appears once under default equality.
        /// </summary>
        public virtual Collection<T> ActiveItems
        {
            get
            {
                IEnumerable<T> allItems = from T elt in Items select elt;
                IEnumerable<T> allRemovedItems = from T elt in RemovedItems select elt;

                return new Collection<T>((allItems.Union(allRemovedItems)).ToList());
            }
        }

        public ICollection UntypedActiveItems
        {
            get { return ActiveItems; }
        }

        /// <summary>
        /// When true, CheckReadOnly makes every insert, replace, remove, clear and AddNew throw
        /// NotSupportedException.
        /// </summary>
        public bool LectureSeule { get; set; }

        private void CheckReadOnly()
        {
            if(LectureSeule)
            {
                throw new NotSupportedException(CB_Objets_Core.BaseEntityCollection_CheckReadOnly_NotSupportedException);
            }
        }

        public Type ItemType
        {
            get { return typeof(T); }
        }

        /// <summary>
        /// Returns the BindingList count of live items only, not RemovedItems.
        /// </summary>
        public int Count
        {
            get { return base.Count; }
        }

        /// <summary>
        /// Looks the item up by ObjectId; with bGetCopy it returns the GetCopy result instead of
        /// the stored instance, and it returns null when nothing matches.
        /// </summary>
        public T FindObjectByGuid(string sId, bool bGetCopy)
        {
            int i = FindObjectIndexByGuid(sId);
            if (i != -1)
            {
                if (!bGetCopy)
                {
                    return this[i];
                }
                else
                {
                    return (T) this[i].GetCopy();
                }
            }
            else
            {
                return null;
            }
        }

        public object UntypedFindObjectByGuid(string sId, bool bGetCopy)
        {
            return FindObjectByGuid(sId, bGetCopy);
        }

        /// <summary>
        /// Linear search returning the first index whose ObjectId equals sId, or -1. Both sides are
        /// coalesced to an empty string, so a null sId matches an item with a null or empty
        /// ObjectId.
        /// </summary>
        public int FindObjectIndexByGuid(string sId)
        {
            if (Items.Count == 0)
            {
                return -1;
            }
            for (int i = 0; i <= Items.Count - 1; i++)
            {
                if ((Items[i].ObjectId ?? "") == (sId ?? ""))
                {
                    return i;
                }
            }
            return -1;
        }

        public int NombreTotalSelectionne
        {
            get
            {
                // Counts only live items; removed items touched by MajSelection are not included.
                int i = (from T elt in Items where elt.Selected select elt).Count();
                return i;
            }
        }

        public void SelectAll()
        {
            MajSelection(true, false);
        }

        public void SelectAll(bool bLockListChangedEvent)
        {
            MajSelection(true, bLockListChangedEvent);
        }

        public void SelectNone()
        {
            MajSelection(false, false);
        }

        public void SelectNone(bool bLockListChangedEvent)
        {
            MajSelection(false, bLockListChangedEvent);
        }

        /// <summary>
        /// Sets Selected on every live and removed item, wrapped in
        /// PropertyChanging/PropertyChanged for NombreTotalSelectionne.
        /// </summary>
        private void MajSelection(bool value, bool bLockListChangedEvent)
        {
            // ActiveItems builds a new list on each read, so this method rebuilds it once for the
            // check and again for the loop.
            if (ActiveItems.Count == 0)
            {
                return;
            }

            OnPropertyChanging("NombreTotalSelectionne");

            // Unlocking here raises no Reset. If an outer lock is already held, the lock call
            // returns Guid.Empty and events stay disabled.
            if (bLockListChangedEvent)
            {
                Guid lockGuid = LockListChangedEvent();

                foreach (T element in ActiveItems)
                {
                    element.Selected = value;
                }

                UnlockListChangedEvent(lockGuid);
            }
            else
            {
                foreach (T element in ActiveItems)
                {
                    element.Selected = value;
                }
            }

            OnPropertyChanged("NombreTotalSelectionne");
        }

        /// <summary>
        /// Applies one change reported for an entity. Aucune always throws, Ajout appends without a
        /// duplicate check, and every other action first needs an item with the same ObjectId.
        /// </summary>
        public void UpdateElement(T element, ActionRealiseSurObjet action)
        {
            if (element == null)
            {
                throw new ArgumentNullException("element");
            }

            if (action == ActionRealiseSurObjet.Aucune)
            {
                UpdateEntityCollectionException<T> exc = new UpdateEntityCollectionException<T>();
                exc.InitializeMessage(element, action);
                throw exc;
            }

            if (action == ActionRealiseSurObjet.Ajout)
            {
                Add(element);
                return;
            }

            // A missing ObjectId throws before any change, for both Modification and Suppression.
            int i = FindObjectIndexByGuid(element.ObjectId);
            if (i == -1)
            {
                UpdateEntityCollectionException<T> exc = new UpdateEntityCollectionException<T>();
                exc.InitializeMessage(element, action);
                throw exc;
            }

            // Goes through SetItem directly, so the stored instance at that index is replaced with
            // the one passed in.
            if (action == ActionRealiseSurObjet.Modification)
            {
                SetItem(i, element);
            }

            // Uses RemoveAt, so the removed item is moved into RemovedItems; any other action
            // leaves the collection unchanged.
            if (action == ActionRealiseSurObjet.Suppression)
            {
                RemoveAt(i);
            }
        }

        public void UntypedUpdateElement(object element, ActionRealiseSurObjet action)
        {
            UpdateElement((T) element, action);
        }

        #endregion

        #region IBindingList support

        /// <summary>
        /// Méthode qu'il faut surcharger dans BindingList
        /// </summary>
        protected override void ApplySortCore(PropertyDescriptor prop, ListSortDirection direction)
        {
            // Sorts the backing list in place when it is a List<T>, as BindingList's default
            // backing list is; otherwise the collection stays unsorted and only the Reset is
            // raised.
            List<T> items = Items as List<T>;
            if (items != null)
            {
                _sortDirection = direction;
                _sortProperty = prop;
                PropertyComparer<T> listComprarer = new PropertyComparer<T>(prop, direction);
                items.Sort(listComprarer);

                _sorted = true;
            }
            else
            {
                _sorted = false;
            }

            // A Reset is raised in both branches so bound views reload their rows.
            OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, -1));
        }

        /// <summary>
        /// Méthode qu'il faut surcharger dans BindingList
        /// </summary>
        protected override bool SupportsSortingCore
        {
            get { return true; }
        }

        /// <summary>
        /// Méthode qu'il faut surcharger dans BindingList
        /// </summary>
        protected override bool IsSortedCore
        {
            get { return _sorted; }
        }

        /// <summary>
        /// Méthode qu'il faut surcharger dans BindingList
        /// </summary>
        protected override void RemoveSortCore()
        {
            // Drops the sort flag and property but leaves the current order and _sortDirection as
            // they are.
            _sorted = false;
            _sortProperty = null;
        }

        /// <summary>
        /// Méthode qu'il faut surcharger dans BindingList
        /// </summary>
        protected override ListSortDirection SortDirectionCore
        {
            get { return _sortDirection; }
        }

        /// <summary>
        /// Méthode qu'il faut surcharger dans BindingList
        /// </summary>
        protected override PropertyDescriptor SortPropertyCore
        {
            get { return _sortProperty; }
        } 
        #endregion

        #region autres

        /// <summary>
        /// Returns the first live item matching the predicate, or null; removed items are not
        /// searched.
        /// </summary>
        public T Find(Predicate<T> oPredicate)
        {
            if (oPredicate == null)
            {
                throw new ArgumentNullException("oPredicate");
            }

            for (int i= 0; i <= Items.Count - 1;i++)
            {
                if (oPredicate(Items[i]))
                {
                    return Items[i];
                }
            }

            return null;
        }

        /// <summary>
        /// Returns a new collection of matching live items in list order, empty when none match.
        /// </summary>
        public Collection<T> FindAll(Predicate<T> oPredicate)
        {
            if (oPredicate == null)
            {
                throw new ArgumentNullException("oPredicate");
            }

            Collection<T> result = new Collection<T>();

            foreach (T item in Items)
            {
                if (oPredicate(item))
                {
                    result.Add(item);
                }
            }

            return result;
        }

        /// <summary>
        /// Moves an item one step by swapping its position in place. A null item, NoChange, a list
        /// of fewer than two items, an unknown ObjectId or a move past either end returns without
        /// doing anything.
        /// </summary>
        public virtual void MoveItem(T item, CollectionItemMovingDirection direction)
        {
            if (item == null)
            {
                return;
            }
            if (direction == CollectionItemMovingDirection.NoChange)
            {
                return;
            }
            if (Items.Count <= 1)
            {
                return;
            }

            // The position comes from an ObjectId lookup, so the item moved is the first one with
            // that ObjectId, which may not be the instance passed in.
            int idx = FindObjectIndexByGuid(item.ObjectId);
            if (idx == -1)
            {
                return;
            }

            if ((idx == 0) & (direction == CollectionItemMovingDirection.Previous))
            {
                return;
            }
            if ((idx == (Items.Count - 1)) & (direction == CollectionItemMovingDirection.Next))
            {
                return;
            }

            switch (direction)
            {
                case CollectionItemMovingDirection.Previous:
                    // Removes through Items so the item skips RemoveItem and is not added to
                    // RemovedItems; base.InsertItem then bypasses the read-only check and the
                    // insert hooks. ItemDeleted is raised here for the remove; the re-insert
                    // raises ItemAdded. For example, with Next from index 1 in a list of 3, the
                    // item ends up at index 2.
                    Items.RemoveAt(idx);
                    if (RaiseListChangedEvents)
                    {
                        OnListChanged(new ListChangedEventArgs(ListChangedType.ItemDeleted, idx));
                    }
                    base.InsertItem(idx - 1, item);
                    break;
                // Same steps in the other direction. For example, Previous from index 2 in a list
                // of 3 puts the item at index 1.
                case CollectionItemMovingDirection.Next:
                    Items.RemoveAt(idx);
                    if (RaiseListChangedEvents)
                    {
                        OnListChanged(new ListChangedEventArgs(ListChangedType.ItemDeleted, idx));
                    }
                    base.InsertItem(idx + 1, item);
                    break;
            }
        }

        /// <summary>
        /// Free-form value carried along with the collection and serialized with it through
        /// WriteObject.
        /// </summary>
        public object Tag { get; set; }

        /// <summary>
        /// Snapshot of the live items as an object array; removed items are not included.
        /// </summary>
        public object[] ToObjectArray()
        {
            object[] result = (from T elt in Items select (object) elt).ToArray();
            return result;
        }

        #endregion

    }
}
