/*
 * Tests the SQL Server worker without a server. Connection strings read back into their parts, and
 * FillParameter maps zero and empty values to DBNull. Dates are formatted in the order set by the
 * server's dateformat option. An updater produces the Transact-SQL for a 1-to-2 step, followed by
 * the version properties. ShopSqlWorker supplies ServerOptions and the database version itself, so
 * all of this runs offline.
 */
using GallaTor.Data;
using GallaTor.Data.SqlServer;
using Xunit;

namespace GallaTor.Tests.Data.SqlServer;

/// <summary>
/// A program's SQL Server worker. No SQL Server can be had here (and the client cannot open a connection under Mono):
/// the answers the server would give (DBCC USEROPTIONS, the version property) are given by the test.
/// </summary>
public sealed class ShopSqlWorker : SqlServerWorker
{
    private readonly DBVersion _version;

    /// <summary>
    /// dateFormat defaults to dmy. With version left at its default, the updater adds the version
    /// property; with a version given, it updates it instead.
    /// </summary>
    public ShopSqlWorker(string connectionString, string dateFormat = "dmy", DBVersion version = default) : base(connectionString, "shop", "dbo")
    {
        ServerOptions = new Dictionary<string, string> { ["dateformat"] = dateFormat };
        _version = version;
    }

    protected override DBVersion FindDatabaseVersion() => _version;
}

/// <summary>A program's schema step from 1 to 2.</summary>
public sealed class ShopSqlUpdater : BaseSqlServerUpdater
{
    /// <summary>
    /// The checker is given version 2, the target of this step.
    /// </summary>
    public ShopSqlUpdater(SqlServerWorker worker) : base(worker, new ShopChecker(worker, 2), 1, 2) { }

    protected override void FillSqlCommands()
    {
        // As the expected commands below show, this adds a nullable column, fills its NULLs with 0
        // and then alters it to NOT NULL.
        EnqueueCreateColumn("dbo", "client", "points", "int", true, false, "0");
        EnqueueDropTable("dbo.client_copie", true);
        // EnqueueWithInfo puts a version header line and a message line before the statement, as
        // in the expected text below.
        EnqueueWithInfo("UPDATE dbo.client SET dmaj='" + FormatSqlDate(2024, 3, 5) + "';");
    }
}

public class SqlServerWorkerTests
{
    private const string Cnx = "Server=srv;Database=shop;Trusted_Connection=False";

    [Fact]
    public void BuiltConnectionStringsParseBack()
    {
        // With a user and password given, TrustedConnection reads false.
        var w = new ShopSqlWorker(SqlServerWorker.BuildConnectionString("srv", "SQLEXPRESS", "shop", "dupont", "secret"));
        Assert.Equal(("srv", "SQLEXPRESS", "shop", "dupont", "secret", false), (w.Serveur, w.InstanceSqlServer, w.Database, w.User, w.Pwd, w.TrustedConnection));

        // With no instance and no credentials, the instance reads empty, the user is the current
        // OS user name and TrustedConnection is true.
        w.ChaineConnexion = SqlServerWorker.BuildConnectionString("srv2", null, "compta");
        Assert.Equal(("srv2", "", "compta", Environment.UserName, "", true), (w.Serveur, w.InstanceSqlServer, w.Database, w.User, w.Pwd, w.TrustedConnection));

        // Only the first = splits a pair, so a password containing = is kept whole; no reads as
        // false.
        w.ChaineConnexion = "Server=srv;User=dupont;Pwd=se=cret;Trusted_Connection=no";
        Assert.Equal(("se=cret", false), (w.Pwd, w.TrustedConnection));
        // sspi counts as true; an unrecognised value throws FormatException, and an empty string
        // throws ArgumentNullException.
        w.ChaineConnexion = "Server=srv;Trusted_Connection=sspi";
        Assert.True(w.TrustedConnection);
        Assert.Throws<FormatException>(() => w.ChaineConnexion = "Server=srv;Trusted_Connection=peut-être");
        Assert.Throws<ArgumentNullException>(() => w.ChaineConnexion = "");
    }

    [Fact]
    public void FillParameterSendsZeroEmptyAndNoDateAsNull()
    {
        // Every zero number type, empty or null string and DateTime.MinValue goes out as DBNull.
        Assert.All(new[] { SqlServerWorker.FillParameter(0), SqlServerWorker.FillParameter(""), SqlServerWorker.FillParameter((string)null), SqlServerWorker.FillParameter(0m),
            SqlServerWorker.FillParameter(0d), SqlServerWorker.FillParameter(0L), SqlServerWorker.FillParameter((byte)0), SqlServerWorker.FillParameter(0f), SqlServerWorker.FillParameter(DateTime.MinValue) },
            v => Assert.Equal(DBNull.Value, v));
        // Strings are trimmed at both ends, but inner spaces stay.
        Assert.Equal("a b", SqlServerWorker.FillParameter(" a b "));
        Assert.Equal(false, SqlServerWorker.FillParameter(false));
        Assert.Equal(2.5m, SqlServerWorker.FillParameter(2.5m));
    }

    [Fact]
    public void FormatSqlDateFollowsTheServerDateOrder()
    {
        // Under dmy, 5 March 2024 at 14:07:09 is written 05-03-2024 14:07:09. Under mdy the day
        // and month swap, and a date given without a time gets 00:00:00. Under ymd the call throws
        // InvalidOperationException.
        Assert.Equal("05-03-2024 14:07:09", new ShopSqlWorker(Cnx).FormatSqlDate(2024, 3, 5, 14, 7, 9));
        Assert.Equal("03-05-2024 00:00:00", new ShopSqlWorker(Cnx, "mdy").FormatSqlDate(2024, 3, 5));
        Assert.Throws<InvalidOperationException>(() => new ShopSqlWorker(Cnx, "ymd").FormatSqlDate(2024, 3, 5));
    }

    [Fact]
    public void UpdaterGeneratesTheTransactSqlAndTheVersionProperties()
    {
        // The commands are read right after construction, and only their SQL text is compared.
        string[] sql = new ShopSqlUpdater(new ShopSqlWorker(Cnx)).SqlCommands.Select(c => c.SqlCommand).ToArray();
        string nl = Environment.NewLine;
        Assert.Equal(new[]
        {
            "IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA='dbo' AND TABLE_NAME='client' AND COLUMN_NAME='points') " + nl + "BEGIN" + nl + "  ALTER TABLE dbo.client ADD points int NULL;" + nl + "END",
            "UPDATE dbo.client SET points=0 WHERE points IS NULL;",
            "ALTER TABLE dbo.client ALTER COLUMN points int NOT NULL;",
            "IF EXISTS (SELECT * FROM dbo.sysobjects WHERE id = OBJECT_ID(N'dbo.client_copie') AND OBJECTPROPERTY(id, N'IsUserTable') = 1) DROP TABLE dbo.client_copie;",
            "-- DatabaseVersion = 2" + nl + "Mise à jour de la base de données" + nl + "UPDATE dbo.client SET dmaj='05-03-2024 00:00:00';",
            "EXEC sys.sp_addextendedproperty @name='DatabaseVersion', @value='2';",
        }, sql.Take(6));
        // The seventh command sets the update date; its value changes from run to run, so only its
        // start is checked.
        Assert.StartsWith("EXEC sys.sp_addextendedproperty @name='DatabaseUpdateDate', @value='", sql[6]);

        // When the database already has a version, the version property is updated rather than
        // added.
        sql = new ShopSqlUpdater(new ShopSqlWorker(Cnx, version: new DBVersion(1))).SqlCommands.Select(c => c.SqlCommand).ToArray();
        Assert.Equal("EXEC sys.sp_updateextendedproperty @name='DatabaseVersion', @value='2';", sql[5]);
    }
}
