/*
 * Raises the collection's query-execution events and keeps _isExecutingQuery in step with them.
 * Each On method updates the flag before invoking handlers, setting it true on begin and false on
 * end or error, so IsExecutingQuery already shows the new state inside a handler. The internal
 * Handle methods have event-handler signatures, so they can be subscribed to another source's
 * events and relay them through these On methods.
 */
using System;
using GallaTor.Diagnostics;
using GallaTor.Extensions;
using GallaTor.Data;

namespace GallaTor.Objets.Core
{
    public partial class BaseDataEntityCollection<T>
    {
        #region IDataProcesssingEvents Members

        /// <summary>
        /// Evénement "BeginExecQuery"
        /// </summary>
        public event EventHandler<BeginExecQueryEventArgs> BeginExecQuery;

        /// <summary>
        /// Fonction de déclenchement de l'evt 'BeginExecQuery'
        /// </summary>
        /// <param name="e"></param>
        protected virtual void OnBeginExecQuery(BeginExecQueryEventArgs e)
        {
            _isExecutingQuery = true;
            // The local copy means the invocation uses the subscriber list as it stood at this
            // point.
            var beginExec = this.BeginExecQuery;

            beginExec?.Invoke(this, e);
        }

        /// <summary>
        /// Evénement "EndExecQuery"
        /// </summary>
        public event EventHandler<EndExecQueryEventArgs> EndExecQuery;

        /// <summary>
        /// Fonction de déclenchement de l'evt 'EndExecQuery'
        /// </summary>
        /// <param name="e"></param>
        protected virtual void OnEndExecQuery(EndExecQueryEventArgs e)
        {
            _isExecutingQuery = false;

            var endExec = this.EndExecQuery;
            endExec?.Invoke(this, e);
        }

        /// <summary>
        /// Evénement "ExecQueryError"
        /// </summary>
        public event EventHandler<ExecQueryErrorEventArgs> ExecQueryError;

        /// <summary>
        /// Fonction de déclenchement de l'evt 'ExecQueryError'
        /// </summary>
        /// <param name="e"></param>
        protected virtual void OnExecQueryError(ExecQueryErrorEventArgs e)
        {
            // An error ends execution just as EndExecQuery does, so the flag is cleared on either
            // path.
            _isExecutingQuery = false;

            var processingError = this.ExecQueryError;
            processingError?.Invoke(this, e);
        }

        #endregion IDataProcesssingEvents Members

        #region IDataQueryExecEvents Members

        public bool IsExecutingQuery
        {
            get
            {
                return _isExecutingQuery;
            }
        }

        /// <summary>
        /// The sender argument is dropped: relayed events reach subscribers with this collection as
        /// sender and the same args object.
        /// </summary>
        internal void HandleBeginExecQuery(object sender, BeginExecQueryEventArgs e)
        {
            this.OnBeginExecQuery(e);
        }

        internal void HandleEndExecQuery(object sender, EndExecQueryEventArgs e)
        {
            this.OnEndExecQuery(e);
        }

        internal void HandleExecQueryError(object sender, ExecQueryErrorEventArgs e)
        {
            this.OnExecQueryError(e);
        }

        #endregion IDataQueryExecEvents Members
    }
}
