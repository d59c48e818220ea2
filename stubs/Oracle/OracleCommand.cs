// Stand-in: Oracle.ManagedDataAccess.Client.OracleCommand, handing on to an NpgsqlCommand (see OracleConnection).
using System.Data;
using System.Data.Common;
using Npgsql;

namespace Oracle.ManagedDataAccess.Client;

public sealed class OracleCommand : DbCommand
{
    /// <summary>
    /// The command text reaches PostgreSQL unchanged, so Oracle-only SQL fails where a real
    /// OracleCommand would run it on Oracle.
    /// </summary>
    private readonly NpgsqlCommand _inner = new();
    private OracleConnection _connection;
    private OracleTransaction _transaction;

    public override string CommandText { get => _inner.CommandText; set => _inner.CommandText = value; }
    public override int CommandTimeout { get => _inner.CommandTimeout; set => _inner.CommandTimeout = value; }
    public override CommandType CommandType { get => _inner.CommandType; set => _inner.CommandType = value; }
    public override bool DesignTimeVisible { get; set; }
    public override UpdateRowSource UpdatedRowSource { get => _inner.UpdatedRowSource; set => _inner.UpdatedRowSource = value; }

    protected override DbConnection DbConnection
    {
        get => _connection;
        set { _connection = (OracleConnection)value; _inner.Connection = _connection?.Inner; }
    }

    protected override DbTransaction DbTransaction
    {
        get => _transaction;
        set { _transaction = (OracleTransaction)value; _inner.Transaction = _transaction?.Inner; }
    }

    protected override DbParameterCollection DbParameterCollection => _inner.Parameters;

    protected override DbParameter CreateDbParameter() => new OracleParameter();

    public override void Cancel() => _inner.Cancel();
    public override void Prepare() => _inner.Prepare();
    public override int ExecuteNonQuery() => _inner.ExecuteNonQuery();
    public override object ExecuteScalar() => _inner.ExecuteScalar();
    protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => _inner.ExecuteReader(behavior);

    protected override void Dispose(bool disposing)
    {
        if (disposing) _inner.Dispose();
        base.Dispose(disposing);
    }
}
