/*
 * Contract for transactions keyed by Guid. BeginTransaction returns the Guid that
 * CommitTransaction and RollbackTransaction take; IsValidTransGuid tests one.
 */
using System;
using System.Data;

namespace GallaTor.Data
{
    public interface IDatabaseTransaction
    {
        bool IsTransactionRunning { get; }

        bool IsValidTransGuid(Guid uid);

        Guid BeginTransaction();

        Guid BeginTransaction(IsolationLevel eLevelIsolation);

        Guid BeginTransaction(IsolationLevel eLevelIsolation, bool bLogger);

        void CommitTransaction(Guid uid);

        void RollbackTransaction(Guid uid);
    }
}
