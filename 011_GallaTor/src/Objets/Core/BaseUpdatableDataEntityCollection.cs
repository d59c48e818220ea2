using GallaTor.Data;
using GallaTor.Extensions;
using GallaTor.FastSerializer;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Security;

namespace GallaTor.Objets.Core
{
	/// <summary>
	/// Classe de base des collections dont les éléments sont mis à jour en base.
	/// </summary>
	[Serializable]
	public abstract class BaseUpdatableDataEntityCollection<T> : BaseDataEntityCollection<T>, IUpdatableDataEntityCollection, IEntitySaveSupport where T : UpdatableDataEntity
	{
		#region Membres privés
		/// <summary>
		/// Guid returned by the worker when this collection opened the transaction; commit and
		/// rollback pass it back so only the opener can close it.
		/// </summary>
		private Guid _transGuid;
		/// <summary>
		/// Set while an element save is in progress, from the element's DataSaving until its
		/// DataSaved or DataSaveError is relayed.
		/// </summary>
		private bool _isDataSaving;
		#endregion
		#region Membres protégés
		protected abstract DBWorker UpdateDataWorker { get; }
		#endregion

		#region Constructeur
		/// <summary>
		/// Constructeur utilisé pour la sérialisation (système)
		/// </summary>
		protected BaseUpdatableDataEntityCollection(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{ }

		[SecurityCritical]
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}

		/// <summary>
		/// The two flags are written after the base data, and the reader must take them back in the
		/// same order.
		/// </summary>
		protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
		{
			if (writer == null) throw new ArgumentNullException(nameof(writer));
			base.InternalSerializeOwnedData(writer, context);
			writer.Write(AutoValidateOnAdding);
			writer.Write(DeleteOnListRemove);
		}

		protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
		{
			if (reader == null) throw new ArgumentNullException(nameof(reader));
			base.InternalDeserializeOwnedData(reader, context);
			AutoValidateOnAdding = reader.ReadBoolean();
			DeleteOnListRemove = reader.ReadBoolean();
		}

		#endregion
		#region Initialisation à partir d'un DataTable

		/// <summary>
		/// Constructeur obligatoire d'une classe dérivée de la classe BaseEntityCollection
		/// </summary>
		protected BaseUpdatableDataEntityCollection()
		{ }

		/// <summary>
		/// Both flags are forced on before filling, so every new collection deletes removed items.
		/// The table fill itself loads elements without validating them.
		/// </summary>
		protected override void InitializeCollection(DataTable dTable)
		{
			AutoValidateOnAdding = true;
			DeleteOnListRemove = true;
			if (dTable == null) throw new ArgumentNullException(nameof(dTable));
			Fill(true, false, dTable);
		}

		/// <summary>
		/// Same as the override, but the caller chooses whether each loaded element is validated on
		/// insert.
		/// </summary>
		protected virtual void InitializeCollection(DataTable dTable, bool bAutoValidateOnElementLoading)
		{
			AutoValidateOnAdding = true;
			DeleteOnListRemove = true;
			if (dTable == null) throw new ArgumentNullException(nameof(dTable));
			Fill(true, bAutoValidateOnElementLoading, dTable);
		}

		#endregion

		#region Initialisation à partir d'un IEnumerable
		/// <summary>
		/// Unlike the table fill, elements supplied as a sequence are validated on insert.
		/// </summary>
		protected override void InitializeCollection(IEnumerable<T> queryResult)
		{
			AutoValidateOnAdding = true;
			DeleteOnListRemove = true;
			if (queryResult == null) throw new ArgumentNullException(nameof(queryResult));
			Fill(true, true, queryResult);
		}
		#endregion

		#region protected
		/// <summary>
		/// La chaîne de connexion devant être utilisée pour l'accès aux données et leur mise à jour.
		/// </summary>
		protected string ChaineConnexion
		{
			get
			{
				return UpdateDataWorker.ChaineConnexion;
			}
			set
			{
				UpdateDataWorker.ChaineConnexion = value;
			}
		}

		/// <summary>
		/// Indique si une transaction a été démarrée par appel de la méthode ChangerTransactionEnCours pour l'objet en cours.
		/// </summary>
		protected bool IsTransactionRunning
		{
			get
			{
				// A null worker means no transaction, so this reads false instead of throwing.
				return (UpdateDataWorker != null) && UpdateDataWorker.IsTransactionRunning;
			}
		}

		/// <summary>
		/// Démarre la transaction dont le type d'isolement standard est ReadCommitted.
		/// </summary>
		protected void BeginTransaction()
		{
			BeginTransaction(IsolationLevel.ReadCommitted, false);
		}

		/// <summary>
		/// Démarre la transaction dont le type d'isolement est précisé en paramètre.
		/// </summary>
		/// <param name="eLevelIsolation">Le type d'isolement.</param>
		protected void BeginTransaction(IsolationLevel eLevelIsolation)
		{
			BeginTransaction(eLevelIsolation, false);
		}

		/// <summary>
		/// Démarre la transaction dont le type d'isolement est précisé en paramètre et précise si le détail des commandes pendant la transaction doit être loggé.
		/// </summary>
		/// <param name="eLevelIsolation">Le type d'isolement.</param>
		/// <param name="bLogger">Vrai pour que les commandes de la transaction soit loggées, faux sinon. Ce paramètre est sans effet si la base de données ne le permet pas.</param>
		protected void BeginTransaction(IsolationLevel eLevelIsolation, bool bLogger)
		{
			// Starting while a transaction is already running does nothing, so nested calls reuse
			// the outer transaction and _transGuid stays as it was.
			if ((UpdateDataWorker != null) && !UpdateDataWorker.IsTransactionRunning)
			{
				_transGuid = UpdateDataWorker.BeginTransaction(eLevelIsolation, bLogger);
			}
		}

		/// <summary>
		/// Valide la transaction en cours.
		/// </summary>
		protected void CommitTransaction()
		{
			if ((UpdateDataWorker != null) && UpdateDataWorker.IsTransactionRunning)
			{
				UpdateDataWorker.CommitTransaction(_transGuid);
			}
		}

		/// <summary>
		/// Annule la transaction en cours.
		/// </summary>
		protected void RollbackTransaction()
		{
			if ((UpdateDataWorker != null) && UpdateDataWorker.IsTransactionRunning)
			{
				UpdateDataWorker.RollbackTransaction(_transGuid);
			}
		}

		/// <summary>
		/// Exécute la commande spécifiée sans attendre de résultat.
		/// </summary>
		/// <param name="eCommandType">Le type de commande à exécuter.</param>
		/// <param name="sCommandText">Le texte de la commande à exécuter.</param>
		/// <param name="oCommandParameters">Le tableau de paramètres du type de commande spécifié.</param>
		protected QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText,
			params DbParameter[] oCommandParameters)
		{
			return UpdateDataWorker.ExecuteNonQuery(
				eCommandType,
				sCommandText,
				oCommandParameters);
		}

		/// <summary>
		/// Exécute la commande spécifiée sans attendre de résultat et précise le temps d'exécution maximum.
		/// </summary>
		/// <param name="eCommandType">Le type de commande à exécuter.</param>
		/// <param name="sCommandText">Le texte de la commande à exécuter.</param>
		/// <param name="iTimeout">Le temps maximum en secondes pour l'exécution de la commande. 0 signifie illimité.</param>
		/// <param name="oCommandParameters">Le tableau de paramètres du type de commande spécifié.</param>
		protected QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, int iTimeout,
			params DbParameter[] oCommandParameters)
		{
			return UpdateDataWorker.ExecuteNonQuery(
				eCommandType,
				sCommandText,
				iTimeout,
				oCommandParameters);
		}

		/// <summary>
		/// Exécute la commande spécifiée sans attendre de résultat et hors transaction courante.
		/// </summary>
		/// <param name="eCommandType">Le type de commande à exécuter.</param>
		/// <param name="sCommandText">Le texte de la commande à exécuter.</param>
		/// <param name="oCommandParameters">Le tableau de paramètres du type de commande spécifié.</param>
		protected QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText,
			params DbParameter[] oCommandParameters)
		{
			return UpdateDataWorker.ExecuteNonQueryNotTransactionnal(
				eCommandType,
				sCommandText,
				oCommandParameters);
		}

		/// <summary>
		/// Exécute la commande spécifiée sans attendre de résultat et précise le temps d'exécution maximum et hors transaction courante.
		/// </summary>
		/// <param name="eCommandType">Le type de commande à exécuter.</param>
		/// <param name="sCommandText">Le texte de la commande à exécuter.</param>
		/// <param name="iTimeout">Le temps maximum en secondes pour l'exécution de la commande. 0 signifie illimité.</param>
		/// <param name="oCommandParameters">Le tableau de paramètres du type de commande spécifié.</param>
		protected QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, int iTimeout,
			params DbParameter[] oCommandParameters)
		{
			return UpdateDataWorker.ExecuteNonQueryNotTransactionnal(
				eCommandType,
				sCommandText,
				iTimeout,
				oCommandParameters);
		}

		/// <summary>
		/// Exécute la commande spécifiée sans attendre de résultat.
		/// </summary>
		/// <param name="handler">Le gestionnaire de logs.</param>
		/// <param name="eCommandType">Le type de commande à exécuter.</param>
		/// <param name="sCommandText">Le texte de la commande à exécuter.</param>
		/// <param name="oCommandParameters">Le tableau de paramètres du type de commande spécifié.</param>
		protected QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText,
			params DbParameter[] oCommandParameters)
		{
			return UpdateDataWorker.ExecuteNonQuery(
				handler,
				eCommandType,
				sCommandText,
				oCommandParameters);
		}

		/// <summary>
		/// Exécute la commande spécifiée sans attendre de résultat et précise le temps d'exécution maximum.
		/// </summary>
		/// <param name="handler">Le gestionnaire de logs.</param>
		/// <param name="eCommandType">Le type de commande à exécuter.</param>
		/// <param name="sCommandText">Le texte de la commande à exécuter.</param>
		/// <param name="iTimeout">Le temps maximum en secondes pour l'exécution de la commande. 0 signifie illimité.</param>
		/// <param name="oCommandParameters">Le tableau de paramètres du type de commande spécifié.</param>
		protected QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout,
			params DbParameter[] oCommandParameters)
		{
			return UpdateDataWorker.ExecuteNonQuery(
				handler,
				eCommandType,
				sCommandText,
				iTimeout,
				oCommandParameters);
		}

		/// <summary>
		/// Exécute la commande spécifiée sans attendre de résultat et hors transaction courante.
		/// </summary>
		/// <param name="handler">Le gestionnaire de logs.</param>
		/// <param name="eCommandType">Le type de commande à exécuter.</param>
		/// <param name="sCommandText">Le texte de la commande à exécuter.</param>
		/// <param name="oCommandParameters">Le tableau de paramètres du type de commande spécifié.</param>
		protected QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText,
			params DbParameter[] oCommandParameters)
		{
			return UpdateDataWorker.ExecuteNonQueryNotTransactionnal(
				handler,
				eCommandType,
				sCommandText,
				oCommandParameters);
		}

		/// <summary>
		/// Exécute la commande spécifiée sans attendre de résultat et précise le temps d'exécution maximum et hors transaction courante.
		/// </summary>
		/// <param name="handler">Le gestionnaire de logs.</param>
		/// <param name="eCommandType">Le type de commande à exécuter.</param>
		/// <param name="sCommandText">Le texte de la commande à exécuter.</param>
		/// <param name="iTimeout">Le temps maximum en secondes pour l'exécution de la commande. 0 signifie illimité.</param>
		/// <param name="oCommandParameters">Le tableau de paramètres du type de commande spécifié.</param>
		protected QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout,
			params DbParameter[] oCommandParameters)
		{
			return UpdateDataWorker.ExecuteNonQueryNotTransactionnal(
				handler,
				eCommandType,
				sCommandText,
				iTimeout,
				oCommandParameters);
		}
		#endregion

		/// <summary>
		/// Indique si lors de l'ajout d'un élément dans la collection l'élément doit être automatiquement validé.
		/// </summary>
		/// <remarks>
		/// Cette propriété est définie par les différentes méthodes de remplissage de la collection.
		/// </remarks>
		public bool AutoValidateOnAdding
		{
			get;
			set;
		}

		/// <summary>
		/// Remplit la collection à partir des données contenues dans le DataTable.
		/// </summary>
		/// <param name="bClearCollectionBefore">Indique s'il faut purger la liste des éléments existants avant d'ajouter les nouvelles données.</param>
		/// <param name="bAutoValidateOnElementLoading">Indique s'il faut que chaque élément soit validé automatiquement en chargement des données.</param>
		/// <param name="dTable">Le DataTable dont les données sont à utiliser pour remplir la EntityCollection.</param>
		public virtual void Fill(bool bClearCollectionBefore, bool bAutoValidateOnElementLoading, DataTable dTable)
		{
			if (dTable == null)
			{
				throw new ArgumentNullException(nameof(dTable));
			}

			object newElement;
			var iPosition = 0;
			// One guid ties the begin, progress and end loading events of this fill together.
			Guid eTransGuid = Guid.NewGuid();
			// Begin and end events are raised only for a non-empty table, so listeners never see
			// an empty load.
			if (dTable.Rows.Count > 0)
			{
				OnBeginLoadData(new BeginLoadDataEventArgs(dTable.Rows.Count, eTransGuid));
				iPosition = 0;
			}
			#region Lock Évènement ListChanged
			// ListChanged is held back during the loop so bound views get no event per row, and
			// the unlock then raises a single Reset, even when an exception escapes.
			Guid eLockGuid = LockListChangedEvent();
			#endregion
			// AutoValidateOnAdding is swapped for the loading value only during the loop, because
			// BeforeInsertItem reads it, and it is restored afterwards.
			bool bTemp = AutoValidateOnAdding;
			try
			{
				if (bClearCollectionBefore)
				{
					Clear();
				}
				AutoValidateOnAdding = bAutoValidateOnElementLoading;
				foreach (DataRow dRow in dTable.Rows)
				{
					// Positions are 1-based. For a 3-row table the elements receive 1, 2 and 3, and
					// progress reports 1/3, 2/3, 3/3.
					iPosition += 1;
					// Calls the element type's non-public (DataRow, int) constructor. A type without
					// one yields null, and that row is skipped.
					newElement = ItemType.CreateInstance(
						BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.DeclaredOnly,
						dRow,
						iPosition);
					if ((newElement != null))
					{
						newElement = ProcessLoadingElement((T)newElement);
						// A row that CheckElementLoading rejects is not added, but it still counts
						// toward progress.
						if (CheckElementLoading((T)newElement))
						{
							Add((T)newElement);
						}
					}
					OnDataLoading(new DataLoadingEventArgs(iPosition, dTable.Rows.Count, eTransGuid));
				}
			}
			finally
			{
				AutoValidateOnAdding = bTemp;
				#region Unlock Évènement ListChanged
				UnlockListChangedEvent(eLockGuid, true);
				#endregion
			}
			if (dTable.Rows.Count > 0)
			{
				OnEndLoadData(new EndLoadDataEventArgs(eTransGuid));
			}
		}

		/// <summary>
		/// Remplit la collection à partir des éléments fournis par l'objet IEnumerable spécifié.
		/// </summary>
		/// <param name="bClearCollectionBefore">Indique s'il faut purger la liste des éléments existants avant d'ajouter les nouvelles données.</param>
		/// <param name="bAutoValidateOnElementLoading">Indique s'il faut que chaque élément soit validé automatiquement en chargement des données.</param>
		/// <param name="elements">Le IEnumerable dont les éléments sont à utiliser pour remplir la EntityCollection.</param>
		public virtual void Fill(bool bClearCollectionBefore, bool bAutoValidateOnElementLoading, IEnumerable<T> elements)
		{
			if (elements == null)
			{
				throw new ArgumentNullException(nameof(elements));
			}
			// Unlike the table fill, the clear happens before the lock is taken, so it raises
			// ListChanged.
			if (bClearCollectionBefore)
			{
				Clear();
			}

			Guid eTransGuid = Guid.NewGuid();
			var iPosition = 0;
			// The sequence is enumerated again by Any and Count, once per item, so a lazy query
			// runs several times. Count is recomputed on every step of the loop.
			if (elements.Any())
			{
				OnBeginLoadData(new BeginLoadDataEventArgs(elements.Count(), eTransGuid));
				iPosition = 0;
			}

			#region Lock Évènement ListChanged
			Guid eLockGuid = LockListChangedEvent();
			#endregion
			bool bTemp = AutoValidateOnAdding;
			try
			{
				AutoValidateOnAdding = bAutoValidateOnElementLoading;
				foreach (T newElement in elements)
				{
					if ((newElement != null))
					{
						T newT = ProcessLoadingElement(newElement);
						if (CheckElementLoading(newT))
						{
							Add(newT);
						}
					}
					// Null elements still advance the position, so progress always reaches Count.
					iPosition++;
					OnDataLoading(new DataLoadingEventArgs(iPosition, elements.Count(), eTransGuid));
				}
			}
			finally
			{
				AutoValidateOnAdding = bTemp;
				#region Unlock Évènement ListChanged
				UnlockListChangedEvent(eLockGuid, true);
				#endregion
			}
			if (elements.Any())
			{
				OnEndLoadData(new EndLoadDataEventArgs(eTransGuid));
			}
		}

		#region Gestion des évènements ListChanged du BindingList en fonction de l'état de données
		/// <summary>
		/// Déclenche l'évènement ListChanged en cas de changement d'état des données d'un élément de la collection.
		/// </summary>
		private void FireListChangedFromDataState(object sender, DataStateChangedEventArgs e)
		{
			// Nothing is raised while ListChanged events are suppressed, for example during a fill
			// lock.
			if (!RaiseListChangedEvents)
			{
				// Pour être plus rapide.
				return;
			}
			T genericSender = (T)sender;
			// The index is looked up by ObjectId, since the sender does not know its position in
			// the list.
			int iNewIndex = FindObjectIndexByGuid(genericSender.ObjectId);
			OnListChanged(
				new EntityListChangedEventArgs(
					ListChangedType.ItemChanged,
					iNewIndex,
					genericSender.IsProcessingDataMajSync));
		}
		#endregion

		/// <summary>
		/// Indique s'il faut supprimer les données de l'élément quand il est retiré de la collection.
		/// </summary>
		public bool DeleteOnListRemove
		{
			get;
			set;
		}

		#region IBindingList override
		/// <summary>
		/// Insère un élément dans la collection.
		/// </summary>
		protected override bool BeforeInsertItem(int index, T item)
		{
			// A null element is refused before the handler is attached.
			if (item == null)
			{
				throw new ArgumentNullException(nameof(item));
			}

			// Gérer les évènements de changement d'état :
			item.DataStateChanged += FireListChangedFromDataState;

			// When auto-validation is on, the element's Validate result replaces the base check
			// and decides whether the insert goes ahead. A refused element is no longer watched.
			bool bAccepted = AutoValidateOnAdding ? item.Validate() : base.BeforeInsertItem(index, item);
			if (!bAccepted)
			{
				item.DataStateChanged -= FireListChangedFromDataState;
			}
			return bAccepted;
		}

		/// <summary>
		/// Remplace un élément dans la collection.
		/// </summary>
		protected override bool BeforeSetItem(int index, T item)
		{
			if (item == null)
			{
				throw new ArgumentNullException(nameof(item));
			}

			// Gérer les évènements de changement d'état :
			item.DataStateChanged += FireListChangedFromDataState;

			return base.BeforeSetItem(index, item);
		}

		/// <summary>
		/// Permet d'exécuter une action spécifique avant le retrait d'un élément de la liste.
		/// </summary>
		/// <param name="index">Index de l'élément à retirer de la collection.</param>
		/// <param name="item">Élément à retirer à la collection.</param>
		protected override bool BeforeRemoveItem(int index, T item)
		{
			if (item == null)
			{
				throw new ArgumentNullException(nameof(item));
			}

			// Arrêter l'écoute des évènements ListChanged :
			item.DataStateChanged -= FireListChangedFromDataState;

			// Removing an element from the list also marks it deleted, unless DeleteOnListRemove
			// has been turned off.
			if (DeleteOnListRemove)
			{
				item.Delete();
			}

			return base.BeforeRemoveItem(index, item);
		}
		#endregion

		#region IUpdatableDataEntityCollection Members

		public bool IsDirty
		{
			get
			{
				// The changed-item list is rebuilt on every read, so this is a full scan of the
				// items.
				return ChangedItems.Count != 0;
			}
		}

		/// <summary>
		/// Récupère la collection des éléments modifiés dans cette collection.
		/// </summary>
		public System.Collections.ObjectModel.Collection<T> ChangedItems
		{
			get
			{
				// Removed elements count as changes only if they are deleted and persistent. A new
				// element that was never saved has nothing to delete in the database.
				IEnumerable<T> oCollection = Items.Where(elt => (elt.IsDirty));
				IEnumerable<T> oCollectionEffaces = RemovedItems.Where(elt =>
					(elt.DataState == DataState.Deleted) && (elt.EstPersistant));

				// Union drops duplicates, so an element that is both in Items and in RemovedItems
				// appears once.
				return new System.Collections.ObjectModel.Collection<T>(oCollection.Union(oCollectionEffaces).ToList());
			}
		}

		/// <summary>
		/// Récupère la collection des éléments modifiés dans cette collection en tant que collection non typée.
		/// </summary>
		public System.Collections.ICollection UntypedChangedItems
		{
			get
			{
				return ChangedItems;
			}
		}

		/// <summary>
		/// Récupère la collection des éléments actifs (non marqués supprimés) dans cette collection.
		/// </summary>
		public override System.Collections.ObjectModel.Collection<T> ActiveItems
		{
			get
			{
				// Les éléments effacés physiquement ne sont pas pris en compte.
				IEnumerable<T> oCollection = Items.Where(elt => (elt.DataState != DataState.Deleted));
				IEnumerable<T> oCollectionEffaces = RemovedItems.Where(elt => (elt.DataState != DataState.Deleted));
				return new System.Collections.ObjectModel.Collection<T>(
					oCollection.Union(oCollectionEffaces).ToList()
					);
			}
		}

		/// <summary>
		/// Nettoie la collection !
		/// </summary>
		/// <remarks>
		/// Traîte les éléments de RemovedItems qui ne sont pas :
		/// - supprimés ET validés en base
		/// - en ajout
		/// </remarks>
		public void ClearUselessObjects()
		{
			// Keeps the removed elements still to be processed. It drops those whose delete
			// succeeded in the database and those that were only added and never saved.
			IEnumerable<T> oCollection = RemovedItems.Where(elt =>
				!((elt.DataState == DataState.Deleted) && (elt.UpdateState == UpdateState.UpdateOk)) &&
				!(elt.DataState == DataState.Added)).ToList();
			// The query is deferred, so it is materialised before Clear. Otherwise it would run
			// over the emptied list.
			RemovedItems.Clear();
			foreach (T oElement in oCollection)
			{
				RemovedItems.Add(oElement);
			}
		}

		/// <summary>
		/// Supprime tous les éléments de la collection.
		/// </summary>
		public bool DeleteAll()
		{
			#region Lock Évènement ListChanged
			Guid eLockGuid = LockListChangedEvent();
			try
			#endregion
			{
				// Always takes the first element. It stops at the first failed Delete and returns
				// false, leaving the elements already removed out of the list.
				while (Count > 0)
				{
					if (Items[0].Delete())
					{
						RemoveAt(0);
					}
					else
					{
						return false;
					}
				}
				return true;
			}
			finally
			{
				// Ne surtout pas afficher quand on a terminé car on est en cours d'effacement :
				#region Unlock Évènement ListChanged
				UnlockListChangedEvent(eLockGuid, false);
				#endregion
			}
		}

		/// <summary>
		/// Supprime tous les éléments sélectionnés de la collection.
		/// </summary>
		public bool DeleteAllSelected()
		{
			#region Lock Évènement ListChanged
			Guid eLockGuid = LockListChangedEvent();
			try
			#endregion
			{
				// The index is stepped back after each removal so the element that shifts into
				// slot i is still examined.
				for (var i = 0; i <= Count - 1; i++)
				{
					var oElement = (UpdatableDataEntity)Items[i];
					if (oElement.Selected)
					{
						if (oElement.Delete())
						{
							RemoveAt(i);
							// Parce que l'indice change :
							i -= 1;
						}
						else
						{
							return false;
						}
					}
				}
				return true;
			}
			finally
			{
				// Ne surtout pas afficher quand on a terminé car on est en cours d'effacement :
				#region Unlock Évènement ListChanged
				UnlockListChangedEvent(eLockGuid, false);
				#endregion
			}
		}
		#endregion
		#region IEntityCollectionSaveSupport Members

		#region Propriétés
		[System.ComponentModel.Browsable(false)]
		public bool IsDataSaving
		{
			get
			{
				return _isDataSaving;
			}
		}
		#endregion
		#region Événements
		public event EventHandler<UpdatableDataEntityEventArgs> DataSaving;
		protected virtual void OnDataSaving(UpdatableDataEntityEventArgs e)
		{
			OnPropertyChanging(nameof(IsDataSaving));
			// The flag is raised around the relayed event so that binding sees IsDataSaving
			// change.
			_isDataSaving = true;
			OnPropertyChanged(nameof(IsDataSaving));
			DataSaving?.Invoke(this, e);
		}

		public event EventHandler<UpdatableDataEntityEventArgs> DataSaved;
		protected virtual void OnDataSaved(UpdatableDataEntityEventArgs e)
		{
			OnPropertyChanging(nameof(IsDataSaving));
			_isDataSaving = false;
			OnPropertyChanged(nameof(IsDataSaving));
			DataSaved?.Invoke(this, e);
		}

		public event EventHandler<UpdatableDataEntityEventArgs> DataSaveError;
		protected virtual void OnDataSaveError(UpdatableDataEntityEventArgs e)
		{
			OnPropertyChanging(nameof(IsDataSaving));
			_isDataSaving = false;
			OnPropertyChanged(nameof(IsDataSaving));
			DataSaveError?.Invoke(this, e);
		}
		#endregion

		protected void ThrowNoSaveToDatabaseSupportException()
		{
			throw new NotSupportedException(
				CB_Objets_Core.BaseUpdatableDataEntityCollection_SavingNotSupported.ToFormat(GetType().FullName));
		}
		public bool SaveToDatabase()
		{
			// T must implement IEntitySaveSupport, since each changed element is cast to it when
			// saving.
			if (typeof(T).GetInterface(typeof(IEntitySaveSupport).FullName) == null)
			{
				// Ne pas appeler ThrowNoSaveToDatabaseSupportException()
				// sinon on a du mal à avoir le nom système du type dans le message
				throw new NotSupportedException(
					CB_Objets_Core.BaseUpdatableDataEntityCollection_SavingNotSupported.ToFormat(GetType().FullName,
						typeof(T).FullName,
						typeof(IEntitySaveSupport).FullName));
			}
			// A collection with no changes saves nothing and reports success.
			if (!IsDirty)
			{
				return true;
			}
			// The transaction is opened, committed or rolled back only by this method, and only
			// when none was already running. Otherwise the caller owns it.
			bool bTransactionDejaEnCours = IsTransactionRunning;
			if (!bTransactionDejaEnCours)
			{
				BeginTransaction();
			}
			// Sauvegarder tous les éléments modifiés :
			foreach (T oChangedElt in ChangedItems)
			{
				// The handlers are attached per element so its save events are relayed by this
				// collection. They are detached again after the save.
				var oChangedItem = (IEntitySaveSupport)oChangedElt;
				// Ajouter les écouteurs pour déclencher les événements en cours :
				oChangedItem.DataSaving += HandleDataSaving;
				oChangedItem.DataSaved += HandleDataSaved;
				oChangedItem.DataSaveError += HandleDataSaveError;
				// Sauvegardeer l'objet :
				bool bResult;
				try
				{
					bResult = oChangedItem.SaveToDatabase();
				}
				catch
				{
					if (!bTransactionDejaEnCours)
					{
						RollbackTransaction();
					}
					throw;
				}
				finally
				{
					// Enlever les écouteurs :
					oChangedItem.DataSaving -= HandleDataSaving;
					oChangedItem.DataSaved -= HandleDataSaved;
					oChangedItem.DataSaveError -= HandleDataSaveError;
				}
				// The first failure rolls back the transaction this method opened and returns at
				// once. Elements already saved are not reverted in memory. An exception thrown by
				// SaveToDatabase also rolls back that transaction and still removes the handlers.
				if (!bResult)
				{
					// S'il y a un problème, annuler
					if (!bTransactionDejaEnCours)
					{
						RollbackTransaction();
					}
					return false;
				}
			}
			if (!bTransactionDejaEnCours)
			{
				CommitTransaction();
			}
			// Enlever les objets effacés de la collection "RemovedItems" :
			ClearUselessObjects();
			return true;
		}

		// Evènements à remonter sur cette classe :
		private void HandleDataSaving(object sender, UpdatableDataEntityEventArgs e)
		{
			OnDataSaving(e);
		}

		private void HandleDataSaved(object sender, UpdatableDataEntityEventArgs e)
		{
			OnDataSaved(e);
		}

		private void HandleDataSaveError(object sender, UpdatableDataEntityEventArgs e)
		{
			OnDataSaveError(e);
		}
		#endregion
	}
}
