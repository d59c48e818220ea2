/*
 * Starts and stops SQL command logging through DataAccessSpy, keeping the Guid returned by
 * BeginLogging in _spyGuid so StopLoggingSqlCommands ends that session. LoggingSqlCommands reads
 * the static DataAccessSpy.SpyActive, not state held by this collection.
 */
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
        #region générateur

        /// <summary>
        /// Indique si l'espion des commandes SQL est actif
        /// </summary>
        public bool LoggingSqlCommands
        {
            get
            {
                return GallaTor.Data.DataAccessSpy.SpyActive;
            }
        }

        public void BeginLoggingSqlCommands(string sTitreLogPart, bool bClearLogBefore)
        {
            // Calling this again overwrites _spyGuid, so only the latest session started here can
            // be stopped through this collection.
            _spyGuid = GallaTor.Data.DataAccessSpy.BeginLogging(sTitreLogPart, bClearLogBefore);
        }

        public void StopLoggingSqlCommands()
        {
            GallaTor.Data.DataAccessSpy.StopLogging(this._spyGuid);
        }

        #endregion fin générateur
    }
}
