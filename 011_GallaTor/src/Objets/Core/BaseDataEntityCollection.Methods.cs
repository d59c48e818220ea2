using System;
using System.Data;
using System.Reflection;
using System.Runtime.CompilerServices;
using GallaTor.Exceptions;
using GallaTor.Extensions;
using GallaTor.FastSerializer;
using GallaTor.Objets.Core.Exceptions;
using GallaTor.Data;

namespace GallaTor.Objets.Core
{
    public partial class BaseDataEntityCollection<T>
    {
        #region min max divers

        /// <summary>
        /// Chargement de la collection depuis une base de données
        /// </summary>
        /// <param name="dTable"></param>
        public virtual void Fill(Boolean bClearCollectionBefore, DataTable dTable)
        {
            if (dTable == null)
            {
                throw new ArgumentNullException("dTable");
            }

            Object newEntity = null;
            int nLoadedRows = 0;
            // One id identifies the whole load across its begin, progress and end events, so
            // listeners can tell concurrent loads apart.
            Guid guidLoading = Guid.NewGuid();    // Pour pouvoir savoir que l'on s'intéresse a ce data loading, notament pour savoir si on doit garder le Progression.IsProgressing à true

            // An empty table raises no begin or end event, and no progress events because the loop
            // does not run, though the clearing still happens.
            if (dTable.Rows.Count > 0)
            {
                OnBeginLoadData(new BeginLoadDataEventArgs(dTable.Rows.Count, guidLoading));
                nLoadedRows = 0;
            }

            // Pour éviter les envois de notification par entité chargée
            // On lock l'envoi des notifications (le flag est remis à sa valeur initiale lors du unlock
            Guid guidLock = base.LockListChangedEvent();

            try
            {
                if (bClearCollectionBefore)
                {
                    // Clearing happens while change notifications are locked, so listeners never see
                    // the collection in its emptied state.
                    this.Clear();
                }

                foreach (DataRow row in dTable.Rows)
                {
                    nLoadedRows++;
                    // Each entity is built through a non-public instance constructor declared on the
                    // item type, taking the row and its 1-based position.
                    newEntity =
                        TypeExtensions.CreateInstance(this.ItemType, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.DeclaredOnly, new object[] { row, nLoadedRows });

                    if (newEntity != null)
                    {
                        // A subclass may substitute or adjust the entity before the filter decides
                        // whether it is kept. The result is what gets added.
                        newEntity = this.ProcessLoadingElement((T)newEntity);

                        // Pour filtrer par le code lors du loading
                        // Par défaut return true -> item added
                        if (this.CheckElementLoading((T)newEntity))
                        {
                            base.Add((T)newEntity);
                        }
                    }

                    // Progress is reported for every row read, including rows the filter rejected, so
                    // the count always reaches the table's row count.
                    OnDataLoading(new DataLoadingEventArgs(nLoadedRows, dTable.Rows.Count, guidLoading));      //Cela est nécessaire pour s'assurer des événements ProcessCountChanged lors du premier événement DataLoading
                }
            }
            finally
            {
                // Débloquer l'envoi des notifications
                base.UnlockListChangedEvent(guidLock, true);
            }

            if (dTable.Rows.Count > 0)
            {
                OnEndLoadData(new EndLoadDataEventArgs(guidLoading));
            }
        }

        /// <summary>
        /// Rechargement de toutes les entités présentes dans la collection
        /// </summary>
        public bool ReloadAll()
        {
            bool bRefreshOK = true;

            Guid guidLock = base.LockListChangedEvent();        // Pour éviter les envois de notification par entité chargée
            
            // Every item is reloaded even after a failure. The result is false if any single
            // reload failed.
            foreach (T item in ActiveItems)
            {
                if (!item.Reload())
                {
                    bRefreshOK = false;
                }
            }

            // Notifications are unlocked only after the loop completes. An exception thrown by
            // Reload leaves them locked.
            base.UnlockListChangedEvent(guidLock);

            return bRefreshOK;
        }

        public int FindObjectIndexByDatabasePrimaryKey(Object primaryKey)
        {
            if (this.Items.Count == 0)
            {
                return -1;
            }

            // Linear scan returning the first match. Items without a key are skipped, so a null
            // primaryKey never matches.
            for (int n = 0; n <= this.Items.Count - 1; n++)
            {
                if (this.Items[n].DatabasePrimaryKeyValue != null)
                {
                    if (this.Items[n].DatabasePrimaryKeyValue.Equals(primaryKey))
                    {
                        return n;
                    }
                }
            }

            return -1;
        }

        /// <summary>
        /// Methode utilitaire pour déclencher les événements IDataProcesssingEvents
        /// </summary>
        protected static void ConnectDataProcessingEvents(IDataProcessingBasicEvent entity, EventHandler<DataProcessingEventArgs> handler)
        {
            // With a null handler nothing is attached. A null entity or worker is simply skipped.
            if (handler == null)
            {
                return;
            }
            if (entity != null)
            {
                entity.DataProcessingEventOccured += handler;
            }
        }

        /// <summary>
        /// Methode utilitaire pour déclencher les événements IDataProcesssingEvents
        /// </summary>
        protected static void DisconnectDataProcessingEvents(IDataProcessingBasicEvent entity, EventHandler<DataProcessingEventArgs> handler)
        {
            if (handler == null)
            {
                return;
            }
            if (entity != null)
            {
                entity.DataProcessingEventOccured -= handler;
            }
        }

        /// <summary>
        /// Methode utilitaire pour déclencher les événements IDataProcesssingEvents
        /// </summary>
        protected static void ConnectDataProcessingEvents(IDataProcessingBasicEvent entity, IDataProcessingBasicEvent worker, EventHandler<DataProcessingEventArgs> handler)
        {
            if (handler == null)
            {
                return;
            }

            if (entity != null)
            {
                entity.DataProcessingEventOccured += handler;
            }

            if (worker != null)
            {
                worker.DataProcessingEventOccured += handler;
            }
        }

        /// <summary>
        /// Methode utilitaire pour déclencher les événements IDataProcesssingEvents
        /// </summary>
        protected static void DisconnectDataProcessingEvents(IDataProcessingBasicEvent entity, IDataProcessingBasicEvent worker, EventHandler<DataProcessingEventArgs> handler)
        {
            if (handler == null)
            {
                return;
            }

            if (entity != null)
            {
                entity.DataProcessingEventOccured -= handler;
            }
            if (worker != null)
            {
                worker.DataProcessingEventOccured -= handler;
            }
        }

        #endregion min max divers
    }
}
