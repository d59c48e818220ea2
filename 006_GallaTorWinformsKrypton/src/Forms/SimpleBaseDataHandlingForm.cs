/*
 * Tracks at most one running query and one running data load by their process ids, and passes each
 * lifecycle event on to an overridable action hook only when the event belongs to the tracked
 * process. Events reach the same On* methods by two routes: the handlers that
 * ConnectBaseFormEvents subscribes to a source, or HandleBaseFormEvents, which unwraps a tagged
 * wrapper. The two id fields are the shared state. While a load is tracked, query events are
 * ignored, and while a query is tracked, a new load is not started. Subclasses override the
 * *Action hooks and call Connect/Disconnect around the lifetime of their data source.
 */
using System;
using System.Windows.Forms;

using GallaTor.Data;

namespace GallaTor.Winforms.Krypton.Forms
{
    public class SimpleBaseDataHandlingForm : SimpleBaseForm
    {
        /// <summary>
        /// Id of the query being followed; Guid.Empty means none. OnBeginExecQuery sets it, and
        /// end, error or ResetQueryAction clears it.
        /// </summary>
        private Guid _execUid;
        /// <summary>
        /// Id of the load being followed; Guid.Empty means none.
        /// </summary>
        private Guid _loadUid;

        public SimpleBaseDataHandlingForm()
        {
            this.InitializeComponent();

            this._execUid = Guid.Empty;
            this._loadUid = Guid.Empty;
        }

        /// <summary>
        /// Subscribes all six handlers and clears both ids, so state left over from an earlier
        /// source cannot block new events. Calling it twice on one source subscribes each handler
        /// twice.
        /// </summary>
        protected void ConnectBaseFormEvents(IDataProcesssingEvents uiObject)
        {
            if (uiObject == null)
            {
                throw new ArgumentNullException(nameof(uiObject));
            }

            uiObject.BeginExecQuery += this.HandleBeginExecQuery;
            uiObject.EndExecQuery += this.HandleEndExecQuery;
            uiObject.ExecQueryError += this.HandleExecQueryError;

            uiObject.BeginLoadData += this.HandleBeginLoadData;
            uiObject.DataLoading += this.HandleDataLoading;
            uiObject.EndLoadData += this.HandleEndLoadData;

            this.ResetActions();
        }

        /// <summary>
        /// Clears both ids after unsubscribing, so a process that began on this source but never
        /// ended does not keep blocking later events.
        /// </summary>
        protected void DisconnectBaseFormEvents(IDataProcesssingEvents uiObject)
        {
            if (uiObject == null)
            {
                throw new ArgumentNullException(nameof(uiObject));
            }

            uiObject.BeginExecQuery -= this.HandleBeginExecQuery;
            uiObject.EndExecQuery -= this.HandleEndExecQuery;
            uiObject.ExecQueryError -= this.HandleExecQueryError;

            uiObject.BeginLoadData -= this.HandleBeginLoadData;
            uiObject.DataLoading -= this.HandleDataLoading;
            uiObject.EndLoadData -= this.HandleEndLoadData;

            this.ResetActions();
        }

        /// <summary>
        /// Null wrappers or null inner args are ignored, and unknown event types fall through with
        /// no effect. Each cast assumes the inner args match the tag, so a mismatch throws
        /// InvalidCastException.
        /// </summary>
        protected void HandleBaseFormEvents(object sender, DataProcessingEventArgs e)
        {
            if (e == null || e.EventArgs == null)
            {
                return;
            }

            switch (e.EventType)
            {
                case GallaTor.Objets.Core.DataProcessingEventType.BeginExecQuery:
                    this.OnBeginExecQuery((BeginExecQueryEventArgs)e.EventArgs);
                    break;
                case GallaTor.Objets.Core.DataProcessingEventType.EndExecQuery:
                    this.OnEndExecQuery((EndExecQueryEventArgs)e.EventArgs);
                    break;
                case GallaTor.Objets.Core.DataProcessingEventType.ExecQueryError:
                    this.OnExecQueryError((ExecQueryErrorEventArgs)e.EventArgs);
                    break;
                case GallaTor.Objets.Core.DataProcessingEventType.BeginLoadData:
                    this.OnBeginLoadData((BeginLoadDataEventArgs)e.EventArgs);
                    break;
                case GallaTor.Objets.Core.DataProcessingEventType.DataLoading:
                    this.OnDataLoading((DataLoadingEventArgs)e.EventArgs);
                    break;
                case GallaTor.Objets.Core.DataProcessingEventType.EndLoadData:
                    this.OnEndLoadData((EndLoadDataEventArgs)e.EventArgs);
                    break;
            }
        }

        protected virtual void OnBeginExecQuery(BeginExecQueryEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            // While a load is tracked, query events are dropped entirely, so queries run as part
            // of that load do not drive the query hooks.
            if (this._loadUid != Guid.Empty)
            {
                return;
            }

            // Only the first query is tracked, and a second begin while it runs is dropped. The
            // hook runs before the id is stored, so inside it _execUid is still Empty.
            if (this._execUid == Guid.Empty)
            {
                this.BeginExecQueryAction(e);
                this._execUid = e.ProcessUniqueId;
            }
        }

        protected virtual void OnEndExecQuery(EndExecQueryEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            if (this._loadUid != Guid.Empty)
            {
                return;
            }

            // Example: after a begin with id A, an end with id B is ignored, and an end with id A
            // runs the hook and frees the slot.
            if (this._execUid == e.ProcessUniqueId)
            {
                this.EndExecQueryAction(e);
                this._execUid = Guid.Empty;
            }
        }

        protected virtual void OnExecQueryError(ExecQueryErrorEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            if (this._loadUid != Guid.Empty)
            {
                return;
            }

            // An error also ends tracking, so a later EndExecQuery with the same id no longer
            // matches and its hook does not run.
            if (this._execUid == e.ProcessUniqueId)
            {
                this.ExecQueryErrorAction(e);
                this._execUid = Guid.Empty;
            }
        }

        protected virtual void OnBeginLoadData(BeginLoadDataEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            // A load is refused while a query is tracked. There is no check on _loadUid, so a
            // second begin replaces the tracked id and the first load's remaining events are
            // ignored.
            if (this._execUid == Guid.Empty)
            {
                this.BeginLoadDataAction(e);
                this._loadUid = e.ProcessUniqueId;
            }
        }

        protected virtual void OnDataLoading(DataLoadingEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            if (this._loadUid == e.ProcessUniqueId)
            {
                this.DataLoadingAction(e);
            }
        }

        protected virtual void OnEndLoadData(EndLoadDataEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            // Clearing the load id here lets query events through again.
            if (this._loadUid == e.ProcessUniqueId)
            {
                this.EndLoadDataAction(e);
                this._loadUid = Guid.Empty;
            }
        }

        /// <summary>
        /// Overrides of ResetQueryAction or ResetLoadAction must call base, or the id stays set and
        /// keeps filtering events.
        /// </summary>
        protected void ResetActions()
        {
            this.ResetQueryAction();
            this.ResetLoadAction();
        }

        protected virtual void ResetQueryAction()
        {
            this._execUid = Guid.Empty;
        }

        /// <summary>
        /// The empty hooks are called only for the tracked process. Each hook runs before its id
        /// field is updated.
        /// </summary>
        protected virtual void BeginExecQueryAction(BeginExecQueryEventArgs e)
        { }

        protected virtual void EndExecQueryAction(EndExecQueryEventArgs e)
        { }

        protected virtual void ExecQueryErrorAction(ExecQueryErrorEventArgs e)
        { }

        protected virtual void ResetLoadAction()
        {
            this._loadUid = Guid.Empty;
        }

        protected virtual void BeginLoadDataAction(BeginLoadDataEventArgs e)
        { }

        protected virtual void DataLoadingAction(DataLoadingEventArgs e)
        { }

        protected virtual void EndLoadDataAction(EndLoadDataEventArgs e)
        { }

        /// <summary>
        /// These private adapters give the subscribed events the same filtering as
        /// HandleBaseFormEvents by calling the same On* methods.
        /// </summary>
        private void HandleBeginExecQuery(object sender, BeginExecQueryEventArgs e)
        {
            this.OnBeginExecQuery(e);
        }

        private void HandleEndExecQuery(object sender, EndExecQueryEventArgs e)
        {
            this.OnEndExecQuery(e);
        }

        private void HandleExecQueryError(object sender, ExecQueryErrorEventArgs e)
        {
            this.OnExecQueryError(e);
        }

        private void HandleBeginLoadData(object sender, BeginLoadDataEventArgs e)
        {
            this.OnBeginLoadData(e);
        }

        private void HandleDataLoading(object sender, DataLoadingEventArgs e)
        {
            this.OnDataLoading(e);
        }

        private void HandleEndLoadData(object sender, EndLoadDataEventArgs e)
        {
            this.OnEndLoadData(e);
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // SimpleBaseDataHandlingForm
            // 
            this.AutoScaleMode = AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(491, 429);
            this.Name = "SimpleBaseDataHandlingForm";
            this.ResumeLayout(false);

        }
    }
}
