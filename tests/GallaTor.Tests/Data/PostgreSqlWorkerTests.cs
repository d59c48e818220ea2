/*
 * Tests the PostgreSQL worker and the schema upgrade flow on it. A rollback undoes a parameterised
 * insert, and a new database reads as version 0. A test run of the upgrade leaves the schema as it
 * was, while a real run moves it to version 1. A failing statement rolls the whole upgrade back.
 * ShopPgUpgrader hands out a ShopPgUpdater only at version 0, and its Faulty flag makes that
 * updater also queue a statement on a table that does not exist.
 */
using System.Data;
using GallaTor.Data;
using GallaTor.Data.PostgreSql;
using Npgsql;
using Xunit;

namespace GallaTor.Tests.Data;

/// <summary>A program's PostgreSQL schema step from 0 to 1 (with a faulty last statement when asked).</summary>
public sealed class ShopPgUpdater : BasePostgreSqlUpdater
{
    private readonly bool _faulty;

    /// <summary>
    /// faulty is kept so that FillSqlCommands can decide whether to queue the failing statement.
    /// </summary>
    public ShopPgUpdater(PostgreSqlWorker worker, IDatabaseChecker checker, int oldVersion, bool faulty) : base(worker, checker, oldVersion, oldVersion + 1) => _faulty = faulty;

    protected override void FillSqlCommands()
    {
        Enqueue("CREATE TABLE client (id int PRIMARY KEY, nom varchar(50));");
        // This ALTER fails after the CREATE has run, and the test expects the CREATE to be undone
        // with it.
        if (_faulty) Enqueue("ALTER TABLE nulle_part ADD x int;");
    }
}

public sealed class ShopPgUpgrader : BaseDatabaseUpgrader<ShopPgWorker, ShopPgUpdater>
{
    private readonly IDatabaseChecker _checker;

    public ShopPgUpgrader(ShopPgWorker worker, IDatabaseChecker checker) : base("shop", worker, checker, -1, null) => _checker = checker;

    /// <summary>
    /// Faulty must be set before UpdateDatabase, since LoadUpdater reads it when it makes the
    /// updater.
    /// </summary>
    public bool Faulty { get; set; }

    public override string Libelle => "shop";

    public override bool InternalSupportsModuleCheck() => false;

    protected override void FillSqlCheckCommands() { }

    protected override ShopPgUpdater LoadUpdater(DBVersion databaseVersion)
        => databaseVersion.Value == 0 ? new ShopPgUpdater(DatabaseWorker, _checker, 0, Faulty) : null;
}

[Collection("Databases")]
public class PostgreSqlWorkerTests
{
    [Fact]
    public void QueriesWithParametersAndRollback()
    {
        using var db = new PgTestDb();
        ShopPgWorker w = db.Worker;
        Assert.True(w.ExecuteNonQuery(CommandType.Text, "CREATE TABLE client (id int PRIMARY KEY, nom varchar(50))").Success);
        Guid uid = w.BeginTransaction();
        // The parameter names omit the @ that the SQL uses, and the insert reports 1 record.
        Assert.Equal(1, w.ExecuteNonQuery(CommandType.Text, "INSERT INTO client VALUES (@id, @nom)", new NpgsqlParameter("id", 1), new NpgsqlParameter("nom", "Dupont")).NbRecords);
        Assert.Equal("Dupont", w.GetDataRow(CommandType.Text, "SELECT nom FROM client WHERE id=@id", new NpgsqlParameter("id", 1))["nom"]);
        w.RollbackTransaction(uid);
        // After the rollback the count is 0, returned as a long.
        Assert.Equal(0L, w.ExecuteScalar(CommandType.Text, "SELECT COUNT(*) FROM client"));
    }

    [Fact]
    public void CreatedDatabaseGivesVersionZeroAndTodaysUpdateDate()
    {
        DbServers.InFrench(() =>
        {
            using var db = new PgTestDb();
            Assert.Equal(0, db.Worker.DatabaseVersion.Value);
            Assert.True(Math.Abs((db.Worker.DatabaseUpdateDate - DateTime.Now).TotalMinutes) < 5);
        });
    }

    [Fact]
    public void TestRunLeavesTheSchemaAndRealRunUpgradesIt()
    {
        using var db = new PgTestDb();
        var upgrader = new ShopPgUpgrader(db.Worker, new ShopChecker(db.Worker, 1));

        // true runs the upgrade as a test: it reports success, but the version stays 0 and no
        // client table is created.
        Assert.True(upgrader.UpdateDatabase(true));
        Assert.Equal(0, db.Worker.DatabaseVersion.Value);
        Assert.DoesNotContain("client", db.Worker.GetTableNames("public").Cast<string>());

        Assert.True(upgrader.UpdateDatabase(false));
        Assert.Equal(1, db.Worker.DatabaseVersion.Value);
        Assert.Contains("client", db.Worker.GetTableNames("public").Cast<string>());
        // The library's sys_db_properties table is listed in lower case by the call made without a
        // schema.
        Assert.Contains("sys_db_properties", db.Worker.GetTableNames().Cast<string>());
    }

    [Fact]
    public void FailedStepRollsTheWholeUpgradeBack()
    {
        using var db = new PgTestDb();
        var upgrader = new ShopPgUpgrader(db.Worker, new ShopChecker(db.Worker, 1)) { Faulty = true };

        // The failing second statement makes the whole step fail. The version stays 0, the table
        // made by the first statement is gone, and no transaction is left open.
        Assert.False(upgrader.UpdateDatabase(false));
        Assert.Equal(0, db.Worker.DatabaseVersion.Value);
        Assert.DoesNotContain("client", db.Worker.GetTableNames("public").Cast<string>());
        Assert.False(db.Worker.IsTransactionRunning);
    }
}
