/*
 * Tests the MySQL worker against a throwaway database. It covers plain and parameterised queries
 * and explicit transactions keyed by a Guid. It also covers error reporting through events, result
 * objects and the DataAccessSpy log, and the version and update date of a new database. The
 * remaining tests cover one-step-at-a-time schema upgrades, the start-up checker and table
 * maintenance. ShopMySqlUpgrader picks a ShopMySqlUpdater for the current version, the updater
 * queues that step's SQL, and ShopChecker is given the version the program expects.
 */
using System.Data;
using System.Data.Common;
using GallaTor.Data;
using GallaTor.Data.MySql;
using GallaTor.Objets.Core;
using MySql.Data.MySqlClient;
using Xunit;

namespace GallaTor.Tests.Data;

/// <summary>A program's start-up check of its database.</summary>
public sealed class ShopChecker : BaseDatabaseChecker<DBWorker>
{
    public ShopChecker(DBWorker worker, int libraryVersion) : base(worker, libraryVersion) { }
}

/// <summary>A program's MySQL schema steps: 0 to 1 creates the table, 1 to 2 adds a column and a copy.</summary>
public sealed class ShopMySqlUpdater : BaseMySqlUpdater
{
    /// <summary>
    /// Each updater covers a single step, from oldVersion to oldVersion + 1.
    /// </summary>
    public ShopMySqlUpdater(MySqlWorker worker, IDatabaseChecker checker, int oldVersion) : base(worker, checker, oldVersion, oldVersion + 1) { }

    protected override void FillSqlCommands()
    {
        // From version 0 the only step is creating the table; returning here keeps the 1-to-2
        // commands out of that step's queue.
        if (OldVersion == 0)
        {
            Enqueue("CREATE TABLE client (id int PRIMARY KEY, nom varchar(50)) ENGINE=InnoDB;");
            return;
        }
        // The test expects existing rows to get 0 in the new column, and an explicit NULL to be
        // refused afterwards.
        EnqueueCreateColumn("client", "points", "int", false, "0");
        EnqueueDropTable("client_copie", true);
        EnqueueSelectInto("client", "client_copie");
    }
}

public sealed class ShopMySqlUpgrader : BaseMySqlUpgrader<ShopMySqlWorker, ShopMySqlUpdater>
{
    private readonly IDatabaseChecker _checker;

    /// <summary>
    /// The checker is kept so LoadUpdater can hand it to each updater it makes.
    /// </summary>
    public ShopMySqlUpgrader(ShopMySqlWorker worker, IDatabaseChecker checker) : base("shop", worker, checker, -1, null) => _checker = checker;

    public override string Libelle => "shop";

    /// <summary>
    /// Versions 0 and 1 get an updater and version 2 gets null; at version 2 the test expects
    /// NeedUpdate to be false.
    /// </summary>
    protected override ShopMySqlUpdater LoadUpdater(DBVersion databaseVersion)
        => databaseVersion.Value < 2 ? new ShopMySqlUpdater(DatabaseWorker, _checker, databaseVersion.Value) : null;
}

[Collection("Databases")]
public class MySqlWorkerTests
{
    private static MySqlParameter P(string name, object value) => new MySqlParameter(name, value);

    /// <summary>
    /// ExecuteScalar returns an object; converting it to Int64 lets the asserts compare it with
    /// plain numbers.
    /// </summary>
    private static long Count(DBWorker w) => Convert.ToInt64(w.ExecuteScalar(CommandType.Text, "SELECT COUNT(*) FROM client"));

    [Fact]
    public void QueriesWithParametersInAndOutOfATransaction()
    {
        using var db = new MySqlTestDb();
        ShopMySqlWorker w = db.Worker;
        Assert.True(w.ExecuteNonQuery(CommandType.Text, "CREATE TABLE client (id int PRIMARY KEY, nom varchar(50)) ENGINE=InnoDB").Success);
        Assert.Equal(1, w.ExecuteNonQuery(CommandType.Text, "INSERT INTO client VALUES (@id, @nom)", P("@id", 1), P("@nom", "Dupont")).NbRecords);
        Assert.Equal("Dupont", w.ExecuteScalar(CommandType.Text, "SELECT nom FROM client WHERE id=@id", P("@id", 1)));
        Assert.Equal("Dupont", w.GetDataRow(CommandType.Text, "SELECT * FROM client WHERE id=@id", P("@id", 1))["nom"]);
        Assert.Null(w.GetDataRow(CommandType.Text, "SELECT * FROM client WHERE id=@id", P("@id", 9)));

        // BeginTransaction returns a Guid that must be passed back to commit or roll back.
        Guid uid = w.BeginTransaction();
        w.ExecuteNonQuery(CommandType.Text, "INSERT INTO client VALUES (@id, @nom)", P("@id", 2), P("@nom", "Martin"));
        // This insert runs outside the open transaction, so it survives the rollback below: 3 rows
        // before, 2 after.
        w.ExecuteNonQueryNotTransactionnal(CommandType.Text, "INSERT INTO client VALUES (@id, @nom)", P("@id", 3), P("@nom", "Durand"));
        Assert.Equal(3, Count(w));
        // Committing with a Guid other than the one returned leaves the transaction running.
        w.CommitTransaction(Guid.NewGuid());
        Assert.True(w.IsTransactionRunning);
        w.RollbackTransaction(uid);
        Assert.False(w.IsTransactionRunning);
        Assert.Equal(2, Count(w));

        uid = w.BeginTransaction(IsolationLevel.ReadCommitted);
        // A second BeginTransaction while one is open returns Guid.Empty. The insert below is
        // committed with uid, as the count of 3 shows.
        Assert.Equal(Guid.Empty, w.BeginTransaction());
        w.ExecuteNonQuery(CommandType.Text, "INSERT INTO client VALUES (@id, @nom)", P("@id", 4), P("@nom", "Petit"));
        w.CommitTransaction(uid);
        // Rows 1, 3 and 4 remain, since row 2 was rolled back.
        Assert.Equal(3, w.GetDataTable(CommandType.Text, "SELECT * FROM client").Rows.Count);
        Assert.Single(w.GetDataSet(CommandType.Text, "SELECT id FROM client WHERE nom=@nom", P("@nom", "Petit")).Tables);

        var read = new List<string>();
        // The callback runs once per row and returning true stops the read. It stops after the
        // second row, so only two of the three names are read and NbRecords is 2.
        QueryResult res = w.ExecuteReader(CommandType.Text, "SELECT nom FROM client ORDER BY id", r => { read.Add(r.GetString(0)); return read.Count == 2; });
        Assert.Equal(new[] { "Dupont", "Durand" }, read);
        Assert.Equal(2, res.NbRecords);
    }

    [Fact]
    public void BadQueryGivesFailureResultErrorEventAndSpyLog()
    {
        using var db = new MySqlTestDb();
        ShopMySqlWorker w = db.Worker;
        var errors = new List<ExecQueryErrorEventArgs>();
        var seen = new List<DataProcessingEventType>();
        // Each failing query raises ExecQueryError once, so the three bad queries below give three
        // events.
        w.ExecQueryError += (s, e) => errors.Add(e);
        // Logging starts here and stops in finally, so a failing assert does not leave the spy
        // logging.
        Guid spy = DataAccessSpy.BeginLogging("test", true);
        try
        {
            // The overload taking a handler reports the query's stages to it: a failed UPDATE
            // gives BeginExecQuery, then ExecQueryError. Failures give Success false for
            // non-queries and null for scalar and table reads.
            Assert.False(w.ExecuteNonQuery((s, e) => seen.Add(e.EventType), CommandType.Text, "UPDATE nulle_part SET x=@x", P("@x", 5)).Success);
            Assert.Null(w.ExecuteScalar(CommandType.Text, "SELEC 1"));
            Assert.Null(w.GetDataTable(CommandType.Text, "SELEC 1"));
            // The spy log holds the command text and each parameter written as name = value.
            Assert.Contains("@x = 5", DataAccessSpy.CurrentLogFileContent);
            Assert.Contains("UPDATE nulle_part SET x=@x", DataAccessSpy.CurrentLogFileContent);
        }
        finally
        {
            DataAccessSpy.StopLogging(spy);
        }
        Assert.Equal(3, errors.Count);
        Assert.Equal("UPDATE nulle_part SET x=@x", errors[0].CommandText);
        Assert.IsAssignableFrom<DbException>(errors[0].DBException);
        Assert.Equal("BeginExecQuery ExecQueryError", string.Join(" ", seen));
        // The worker must not stay flagged as executing after the errors.
        Assert.False(w.IsExecutingQuery);
    }

    [Fact]
    public void CreatedDatabaseGivesVersionZeroAndTodaysUpdateDate()
    {
        DbServers.InFrench(() =>
        {
            using var db = new MySqlTestDb();
            // A freshly created database reads as version 0, with an update date within five
            // minutes of now.
            Assert.Equal(0, db.Worker.DatabaseVersion.Value);
            Assert.True(Math.Abs((db.Worker.DatabaseUpdateDate - DateTime.Now).TotalMinutes) < 5);
        });
    }

    [Fact]
    public void UpgraderTakesTheSchemaOneVersionAtATime()
    {
        DbServers.InFrench(() =>
        {
            using var db = new MySqlTestDb();
            // The checker expects version 2, and each UpdateDatabase call moves one step: 0 to 1,
            // then 1 to 2.
            var upgrader = new ShopMySqlUpgrader(db.Worker, new ShopChecker(db.Worker, 2));
            Assert.True(upgrader.UpdateDatabase(false));
            Assert.Equal(1, db.Worker.DatabaseVersion.Value);
            // A row is added between the steps so the second step's new column and copy can be
            // checked on existing data.
            db.Worker.ExecuteNonQuery(CommandType.Text, "INSERT INTO client (id, nom) VALUES (@id, @nom)", P("@id", 1), P("@nom", "Dupont"));

            Assert.True(upgrader.UpdateDatabase(false));
            Assert.Equal(2, db.Worker.DatabaseVersion.Value);
            Assert.False(upgrader.NeedUpdate);
            // The existing row gets the default 0 in the new column, and the copy table carries
            // it.
            Assert.Equal(0, db.Worker.GetDataRow(CommandType.Text, "SELECT points FROM client_copie WHERE id=@id", P("@id", 1))["points"]);
            // After the step the column refuses NULL.
            Assert.False(db.Worker.ExecuteNonQuery(CommandType.Text, "INSERT INTO client (id, nom, points) VALUES (@id, @nom, NULL)", P("@id", 2), P("@nom", "Martin")).Success);
            Assert.True(Math.Abs((db.Worker.DatabaseUpdateDate - DateTime.Now).TotalMinutes) < 5);
        });
    }

    [Fact]
    public void CheckerPassesOnlyWhenServerAnswersAndVersionsMatch()
    {
        using var db = new MySqlTestDb();
        int port = int.Parse(DbServers.MySqlPort);
        // A version-0 database passes a checker for 0. A checker for 1 fails unless the last
        // argument is true. The same host on port 1 fails, and so does an unknown database name.
        Assert.True(new ShopChecker(db.Worker, 0).CheckDatabase(DbServers.MySqlHost, port, 5000));
        Assert.False(new ShopChecker(db.Worker, 1).CheckDatabase(DbServers.MySqlHost, port, 5000));
        Assert.True(new ShopChecker(db.Worker, 1).CheckDatabase(DbServers.MySqlHost, port, 5000, true));
        Assert.False(new ShopChecker(db.Worker, 0).CheckDatabase(DbServers.MySqlHost, 1, 5000));
        // A worker built with the same server credentials on a database name that does not exist.
        var unknownDb = new ShopMySqlWorker(MySqlWorker.BuildConnectionString(DbServers.MySqlHost, DbServers.MySqlPort, DbServers.MySqlUser, DbServers.MySqlPassword, db.Name + "x"), db.Name + "x");
        Assert.False(new ShopChecker(unknownDb, 0).CheckDatabase(DbServers.MySqlHost, port, 5000));
    }

    [Fact]
    public void MaintenanceRunsOnEveryTableOfTheDatabase()
    {
        using var db = new MySqlTestDb();
        db.Worker.ExecuteNonQuery(CommandType.Text, "CREATE TABLE client (id int PRIMARY KEY) ENGINE=InnoDB");
        // Connection-string keys as the connector accepts them, in any case.
        var w = new ShopMySqlWorker($"Server={DbServers.MySqlHost};Port={DbServers.MySqlPort};User={DbServers.MySqlUser};Password={DbServers.MySqlPassword};Database={db.Name}", db.Name);
        var sent = new List<string>();
        var errors = new List<string>();
        // BeginExecQuery exposes each command's text, so the maintenance statements can be matched
        // exactly.
        w.BeginExecQuery += (s, e) => sent.Add(e.DBCommand.CommandText);
        w.ExecQueryError += (s, e) => errors.Add(e.CommandText);

        // The test expects statements for both the client table and sys_DB_PROPERTIES, with each
        // table name in backquotes and no errors raised.
        w.OptimizeDatabase();
        w.RepairDatabase();
        w.AnalyseDatabase();

        Assert.Empty(errors);
        Assert.Contains("OPTIMIZE TABLE `client`;", sent);
        Assert.Contains("REPAIR TABLE `sys_DB_PROPERTIES`;", sent);
        Assert.Contains("ANALYZE TABLE `client`;", sent);
    }
}
