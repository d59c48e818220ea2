// Stand-in: Oracle.ManagedDataAccess.Client.OracleTransaction, handing on to an NpgsqlTransaction (see OracleConnection).
using System.Data;
using System.Data.Common;
using Npgsql;

namespace Oracle.ManagedDataAccess.Client;

public sealed class OracleTransaction : DbTransaction
{
    private readonly OracleConnection _connection;

    internal OracleTransaction(OracleConnection connection, NpgsqlTransaction inner)
    {
        _connection = connection;
        Inner = inner;
    }

    internal NpgsqlTransaction Inner { get; }

    protected override DbConnection DbConnection => _connection;
    public override IsolationLevel IsolationLevel => Inner.IsolationLevel;
    public override void Commit() => Inner.Commit();
    public override void Rollback() => Inner.Rollback();

    protected override void Dispose(bool disposing)
    {
        if (disposing) Inner.Dispose();
        base.Dispose(disposing);
    }
}
