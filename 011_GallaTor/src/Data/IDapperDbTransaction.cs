using System;
using System.Data;
using System.Threading;
using System.Threading.Tasks;
using GallaTor.Monitoring;


/// <summary>
/// Management of database transactions
/// </summary>
namespace GallaTor.Data;

/// <summary>
/// Describe the roles of the database transaction manager
/// </summary>
public interface IDapperDbTransaction
	{
	/// <summary>
	/// Gets the currently running transaction
	/// </summary>
	IDbTransaction? Transaction { get; }


	/// <summary>
	/// Gets the guid of the current transaction
	/// </summary>
	Guid TransactionGuid { get; }


	/// <summary>
	/// Gets a value indicating whether a transaction is currently started
	/// </summary>
	bool IsTransactionRunning { get; }


	/// <summary>
	/// Gets a value indicating whether on external transaction is currently running
	/// </summary>
	bool HasExternalTransactionRunning { get; }


	/// <summary>
	/// Verifies if the specified transaction guid is the valid
	/// </summary>
	/// <param name="uid">Transaction guid</param>
	/// <returns>True if the guid corresponds to the current transaction guid, False otherwise</returns>
	bool IsValidTransGuid (Guid uid);


	/// <summary>
	/// Join or re-use an existing external transaction located in the dapperWorker param
	/// </summary>
	/// <param name="dbWorker">External worker</param>
	void JoinExternalTransaction (IDapperDbTransaction dbWorker);


	/// <summary>
	/// Detach an external transaction
	/// </summary>
	void DetachExternalTransaction ();


	/// <summary>
	/// Starts a database transaction.
	/// </summary>
	/// <returns>The guid of the started transaction</returns>
	Guid BeginTransaction ();


	/// <summary>
	/// Starts a database transaction with the specified isolation level
	/// </summary>
	/// <param name="eLevelIsolation">Isolation level</param>
	/// <returns>The guid of the started transaction</returns>
	Guid BeginTransaction (IsolationLevel eLevelIsolation);


	/// <summary>
	/// Starts a database transaction.
	/// </summary>
	/// <param name="cancellationToken">Cancellation token</param>
	/// <returns>The guid of the started transaction</returns>
	Task<Guid> BeginTransactionAsync (CancellationToken cancellationToken = default);


	/// <summary>
	/// Starts a database transaction with the specified isolation level
	/// </summary>
	/// <param name="eLevelIsolation">Isolation level</param>
	/// <param name="cancellationToken">Cancellation token</param>
	/// <returns>The guid of the started transaction</returns>
	Task<Guid> BeginTransactionAsync (IsolationLevel eLevelIsolation, CancellationToken cancellationToken = default);


	/// <summary>
	/// Commits database transaction.
	/// </summary>
	/// <param name="uid">Uid of the transaction</param>
	void CommitTransaction (Guid uid);


	/// <summary>
	/// Commits database transaction.
	/// </summary>
	/// <param name="uid">Uid of the transaction</param>
	/// <param name="progress">Progression tick to monitor the progress</param>
	void CommitTransaction (Guid uid, TickProgress progress);


	/// <summary>
	/// Rolls back a transaction from a pending state.
	/// </summary>
	/// <param name="uid">Uid of the transaction</param>
	void RollbackTransaction (Guid uid);


	/// <summary>
	/// Rolls back a transaction from a pending state.
	/// </summary>
	/// <param name="uid">Uid of the transaction</param>
	/// <param name="progress">Progression tick to monitor the progress</param>
	void RollbackTransaction (Guid uid, TickProgress progress);
	}
