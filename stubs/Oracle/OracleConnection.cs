// Stand-in: Oracle.ManagedDataAccess.Client.OracleConnection. No Oracle server can be had here: the connection hands
// every call on to the local PostgreSQL through Npgsql, after translating the Oracle connection string.
using System.Data;
using System.Data.Common;
using Npgsql;

namespace Oracle.ManagedDataAccess.Client;

public sealed class OracleConnection : DbConnection
{
    private string _connectionString = string.Empty;

    internal NpgsqlConnection Inner { get; } = new NpgsqlConnection();

    public OracleConnection(string connectionString) => ConnectionString = connectionString;

    public override string ConnectionString
    {
        get => _connectionString;
        set
        {
            _connectionString = value ?? string.Empty;
            Inner.ConnectionString = ToNpgsql(_connectionString);
        }
    }

    /// <summary>
    /// "Data Source=host[:port][/service];User Id=u;Password=p;..." gives "Host=host;Port=port;Database=service;
    /// Username=u;Password=p;...": the other keys are handed on as they are.
    /// </summary>
    internal static string ToNpgsql(string oracle)
    {
        var source = new DbConnectionStringBuilder { ConnectionString = oracle };
        var target = new NpgsqlConnectionStringBuilder();
        foreach (string key in source.Keys)
        {
            string value = source[key].ToString();
            switch (key.ToLowerInvariant())
            {
                // Only the host[:port][/service] form is read. A TNS alias, which ODP.NET would
                // resolve, becomes the PostgreSQL host name as it stands, and a port that is not a
                // number makes int.Parse throw.
                case "data source":
                    string ds = value.TrimStart('/');
                    int slash = ds.IndexOf('/');
                    if (slash >= 0) { target.Database = ds.Substring(slash + 1); ds = ds.Substring(0, slash); }
                    int colon = ds.IndexOf(':');
                    if (colon >= 0) { target.Port = int.Parse(ds.Substring(colon + 1)); ds = ds.Substring(0, colon); }
                    target.Host = ds;
                    break;
                case "user id": target.Username = value; break;
                default: target[key] = value; break;
            }
        }
        return target.ConnectionString;
    }

    public override string Database => Inner.Database;
    public override string DataSource => Inner.DataSource;
    public override string ServerVersion => Inner.ServerVersion;
    public override ConnectionState State => Inner.State;

    public override void Open() => Inner.Open();
    public override void Close() => Inner.Close();
    public override void ChangeDatabase(string databaseName) => Inner.ChangeDatabase(databaseName);

    protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel) =>
        new OracleTransaction(this, Inner.BeginTransaction(isolationLevel));

    protected override DbCommand CreateDbCommand() => new OracleCommand { Connection = this };

    protected override void Dispose(bool disposing)
    {
        if (disposing) Inner.Dispose();
        base.Dispose(disposing);
    }
}
