using System.Data;
using System.Globalization;
using GallaTor.Data.MySql;
using GallaTor.Data.PostgreSql;
using Npgsql;
using Xunit;

namespace GallaTor.Tests.Data;

/// <summary>
/// The servers started by .ci/run on loopback; address and login from the same variables and defaults.
/// </summary>
internal static class DbServers
{
    private static string Env(string name, string fallback)
    {
        string value = Environment.GetEnvironmentVariable(name);
        return string.IsNullOrEmpty(value) ? fallback : value;
    }

    public static string MySqlHost => Env("GALLATOR_MYSQL_HOST", "127.0.0.1");
    public static string MySqlPort => Env("GALLATOR_MYSQL_PORT", "13306");
    public static string MySqlUser => Env("GALLATOR_MYSQL_USER", "gallator");
    public static string MySqlPassword => Env("GALLATOR_MYSQL_PASSWORD", "gallator");
    public static string PgHost => Env("GALLATOR_PG_HOST", "127.0.0.1");
    public static string PgPort => Env("GALLATOR_PG_PORT", "15432");
    public static string PgUser => Env("GALLATOR_PG_USER", "postgres");
    public static string PgPassword => Env("GALLATOR_PG_PASSWORD", "postgres");

    public static string NewDatabaseName() => "gt_" + Guid.NewGuid().ToString("N").Substring(0, 12);

    /// <summary>Runs <paramref name="action"/> under the French culture the programs use.</summary>
    public static void InFrench(Action action)
    {
        CultureInfo before = CultureInfo.CurrentCulture;
        CultureInfo.CurrentCulture = new CultureInfo("fr-FR");
        try { action(); }
        finally { CultureInfo.CurrentCulture = before; }
    }
}

/// <summary>The data tests share the SQL spy and the servers: they run one at a time.</summary>
[CollectionDefinition("Databases")]
public sealed class DatabasesCollection : ICollectionFixture<DatabasesCollection>
{
    public DatabasesCollection()
    {
        KeyNameTexts.Use(typeof(GallaTor.Data.DBWorker).Assembly.GetType("GallaTor.Data.CB_Data"));
        KeyNameTexts.Use(typeof(GallaTor.Data.DBWorker).Assembly.GetType("GallaTor.UI.Core.CB_UI_Core"));
    }
}

/// <summary>A program's MySQL worker.</summary>
public sealed class ShopMySqlWorker : MySqlWorker
{
    public ShopMySqlWorker(string connectionString, string databaseName) : base(connectionString, databaseName, null) { }
}

/// <summary>A program's PostgreSQL worker.</summary>
public sealed class ShopPgWorker : PostgreSqlWorker
{
    public ShopPgWorker(string connectionString) : base(connectionString, "public") { }
}

/// <summary>A fresh MySQL database with its property table, dropped at the end.</summary>
public sealed class MySqlTestDb : IDisposable
{
    public MySqlTestDb()
    {
        Name = DbServers.NewDatabaseName();
        Worker = new ShopMySqlWorker(MySqlWorker.BuildConnectionString(DbServers.MySqlHost, DbServers.MySqlPort, DbServers.MySqlUser, DbServers.MySqlPassword, Name), Name);
        Worker.CreateDatabase();
    }

    public string Name { get; }
    public ShopMySqlWorker Worker { get; }

    public void Dispose() => Worker.ExecuteNonQueryNotTransactionnal(CommandType.Text, "DROP DATABASE `" + Name + "`;");
}

/// <summary>A fresh PostgreSQL database with its property table, dropped at the end.</summary>
public sealed class PgTestDb : IDisposable
{
    public PgTestDb()
    {
        Name = DbServers.NewDatabaseName();
        Worker = new ShopPgWorker(PostgreSqlWorker.BuildConnectionString(DbServers.PgHost, DbServers.PgPort, DbServers.PgUser, DbServers.PgPassword, Name));
        Worker.CreateDatabase();
    }

    public string Name { get; }
    public ShopPgWorker Worker { get; }

    public void Dispose()
    {
        using var cnx = new NpgsqlConnection(PostgreSqlWorker.BuildConnectionString(DbServers.PgHost, DbServers.PgPort, DbServers.PgUser, DbServers.PgPassword));
        cnx.Open();
        using var cmd = cnx.CreateCommand();
        cmd.CommandText = "DROP DATABASE \"" + Name + "\" WITH (FORCE);";
        cmd.ExecuteNonQuery();
    }
}
