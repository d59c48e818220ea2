/*
 * Tests the Oracle worker. A built connection string reads back into data source, user, password
 * and extra settings, and an empty one is refused. Parameterised queries with a rollback and a
 * commit run against a fresh PostgreSQL test database.
 */
using System.Data;
using GallaTor.Data.Oracle;
using Oracle.ManagedDataAccess.Client;
using Xunit;

namespace GallaTor.Tests.Data.Oracle;

/// <summary>A program's Oracle worker (here over the client stand-in, which reaches the local PostgreSQL).</summary>
public sealed class ShopOracleWorker : OracleWorker
{
    public ShopOracleWorker(string connectionString) : base(connectionString, "shop", "public") { }
}

[Collection("Databases")]
public class OracleWorkerTests
{
    [Fact]
    public void BuiltConnectionStringParsesBackAndKeepsTheOtherSettings()
    {
        // Pooling=false is appended to the built string; it reads back as the extra settings, with
        // a leading semicolon and no trailing one.
        var w = new ShopOracleWorker(OracleWorker.BuildConnectionString("srv:1521/ORCL", "dupont", "secret") + "Pooling=false;");
        Assert.Equal("srv:1521/ORCL", w.DataSource);
        Assert.Equal("dupont", w.User);
        Assert.Equal("secret", w.Pwd);
        Assert.Equal(";Pooling=false", w.ComplementChaineConnexion);

        // An empty connection string is refused with ArgumentNullException.
        Assert.Throws<ArgumentNullException>(() => w.ChaineConnexion = "");
    }

    [Fact]
    public void QueriesWithParametersAndATransaction()
    {
        using var db = new PgTestDb();
        // The data source takes the host:port/database form.
        var w = new ShopOracleWorker(OracleWorker.BuildConnectionString(DbServers.PgHost + ":" + DbServers.PgPort + "/" + db.Name, DbServers.PgUser, DbServers.PgPassword));
        Assert.True(w.ExecuteNonQuery(CommandType.Text, "CREATE TABLE client (id int PRIMARY KEY, nom varchar(50))").Success);

        Guid uid = w.BeginTransaction();
        // Parameters are marked with a colon in the SQL and bound by name.
        Assert.Equal(1, w.ExecuteNonQuery(CommandType.Text, "INSERT INTO client VALUES (:id, :nom)", new OracleParameter("id", 1), new OracleParameter("nom", "Dupont")).NbRecords);
        w.RollbackTransaction(uid);
        Assert.Null(w.GetDataRow(CommandType.Text, "SELECT nom FROM client WHERE id=:id", new OracleParameter("id", 1)));

        uid = w.BeginTransaction();
        w.ExecuteNonQuery(CommandType.Text, "INSERT INTO client VALUES (:id, :nom)", new OracleParameter("id", 2), new OracleParameter("nom", "Martin"));
        w.CommitTransaction(uid);
        Assert.Equal("Martin", w.GetDataTable(CommandType.Text, "SELECT nom FROM client").Rows[0]["nom"]);
        Assert.Equal(1L, w.ExecuteScalar(CommandType.Text, "SELECT COUNT(*) FROM client"));
    }
}
