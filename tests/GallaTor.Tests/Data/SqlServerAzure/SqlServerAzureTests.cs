/*
 * Tests the Azure SQL data layer without reaching a server. ShopAzureWorker reports whatever
 * database version the test gives it, ShopAzureUpdater queues one schema step from 1 to 2, and the
 * two entities expose what their FillParameter returns. The tests check that built connection
 * strings parse back into their parts, that FillParameter maps zeros, null strings and default
 * dates to DBNull, that the updater emits its statements followed by the version rows, and that
 * entities fill their parameters the same way.
 */
using System.Data;
using GallaTor.Data;
using GallaTor.Data.SqlServerAzure;
using GallaTor.Objets.Core.SqlServerAzure;
using Xunit;

namespace GallaTor.Tests.Data.SqlServerAzure;

/// <summary>A program's Azure SQL worker. No Azure server can be had here: the version the server would give comes from the test.</summary>
public sealed class ShopAzureWorker : SqlServerAzureWorker
{
    /// <summary>
    /// Version returned by FindDatabaseVersion; it is default(DBVersion) when none is passed, and
    /// the updater test shows that this yields INSERT version rows while DBVersion(1) yields an
    /// UPDATE.
    /// </summary>
    private readonly DBVersion _version;

    public ShopAzureWorker(string connectionString, DBVersion version = default) : base(connectionString, "shop", "dbo") => _version = version;

    /// <summary>
    /// Replaces the server lookup, so the version an updater sees comes only from the constructor
    /// argument.
    /// </summary>
    protected override DBVersion FindDatabaseVersion() => _version;
}

/// <summary>A program's schema step from 1 to 2.</summary>
public sealed class ShopAzureUpdater : BaseSqlServerAzureUpdater
{
    public ShopAzureUpdater(SqlServerAzureWorker worker) : base(worker, new ShopChecker(worker, 2), 1, 2) { }

    /// <summary>
    /// The updater test expects these statements in exactly this order, with the version rows
    /// appended after them.
    /// </summary>
    protected override void FillSqlCommands()
    {
        // With false as the last argument, the expected statement is "ALTER TABLE dbo.client ADD
        // points int NULL;".
        EnqueueCreateColumn("dbo", "client", "points", "int", false);
        EnqueueDropPrimaryKey("dbo.client", "PK_client", false);
        // The test expects this statement prefixed by a "-- DatabaseVersion = 2" line and a blank
        // line.
        EnqueueWithInfo("CREATE INDEX IX_client ON dbo.client (nom);");
    }
}

// A program's Azure entities: each builds the values of its save parameters with FillParameter.
public sealed class AzureClient : SqlServerAzureUpdatableDataEntity
{
    /// <summary>
    /// The load and save overrides are inert; these entities are only used to call FillParameter
    /// through Valeurs.
    /// </summary>
    public override string TypeEntiteMetier => "Client";
    public override string IdentiteEntiteMetier => "1";
    protected override DBWorker UpdateDataWorker => null;
    protected override DataRow ReloadDataRow => null;
    protected override void FillEntityFromDataRow(DataRow dRow, int rowPosition) { }
    protected override bool InternalSaveEntityToDatabase(string mode) => false;
    public object[] Valeurs(string nom, int points) => new[] { FillParameter(nom), FillParameter(points) };
}

public sealed class AzureClientHisto : SqlServerAzureUpdatableDataEntityAvecHistoMaj
{
    public override string TypeEntiteMetier => "Client";
    public override string IdentiteEntiteMetier => "1";
    protected override DBWorker UpdateDataWorker => null;
    protected override DataRow ReloadDataRow => null;
    protected override void FillEntityFromDataRow(DataRow dRow, int rowPosition) { }
    protected override bool InternalSaveEntityToDatabase(string mode) => false;
    public object[] Valeurs(decimal solde, DateTime dmaj) => new[] { FillParameter(solde), FillParameter(dmaj) };
}

public class SqlServerAzureTests
{
    /// <summary>
    /// A well-formed string that is only needed to build a worker; none of its parts are asserted.
    /// </summary>
    private const string Cnx = "Server=srv;Database=shop;User=dupont;Pwd=secret;Trusted_Connection=False";

    [Fact]
    public void BuiltConnectionStringsParseBack()
    {
        var w = new ShopAzureWorker(SqlServerAzureWorker.BuildConnectionString("srv", "inst", "shop", "dupont", "secret"));
        Assert.Equal(("srv", "inst", "shop", "dupont", "secret", false, ""), (w.Serveur, w.InstanceSqlServer, w.Database, w.User, w.Pwd, w.TrustedConnection, w.UserDomaine));

        // Setting ChaineConnexion parses again. Without a user, the test expects a trusted
        // connection, the current OS user name and an empty password. The trailing ";" is
        // accepted.
        w.ChaineConnexion = SqlServerAzureWorker.BuildConnectionString("srv2", "", "compta") + ";";
        Assert.Equal(("srv2", "", "compta", Environment.UserName, "", true), (w.Serveur, w.InstanceSqlServer, w.Database, w.User, w.Pwd, w.TrustedConnection));

        // A password containing '=' keeps its whole value, so only the first '=' of a pair
        // separates the key.
        w.ChaineConnexion = "Server=srv;User=dupont;Pwd=se=cret;Trusted_Connection=no";
        Assert.Equal(("se=cret", false), (w.Pwd, w.TrustedConnection));
        w.ChaineConnexion = "Server=srv;Trusted_Connection=yes";
        Assert.True(w.TrustedConnection);
        // "yes" and "sspi" both read as true, and parsing also applies to the constructor's
        // string.
        Assert.True(new ShopAzureWorker("Server=srv;Trusted_Connection=sspi").TrustedConnection);
        Assert.Throws<InvalidOperationException>(() => w.ChaineConnexion = "Server=srv;Trusted_Connection=peut-être");
    }

    [Fact]
    public void FillParameterSendsZeroEmptyAndNoDateAsNull()
    {
        Assert.All(new[] { SqlServerAzureWorker.FillParameter(0), SqlServerAzureWorker.FillParameter((string)null), SqlServerAzureWorker.FillParameter(0m),
            SqlServerAzureWorker.FillParameter(0d), SqlServerAzureWorker.FillParameter(0L), SqlServerAzureWorker.FillParameter((byte)0), SqlServerAzureWorker.FillParameter(0f), SqlServerAzureWorker.FillParameter(default(DateTime)) },
            v => Assert.Equal(DBNull.Value, v));
        // A blank string is trimmed to "" rather than becoming DBNull; only a null string gives
        // DBNull.
        Assert.Equal("", SqlServerAzureWorker.FillParameter("  "));
        Assert.Equal(false, SqlServerAzureWorker.FillParameter(false));
    }

    [Fact]
    public void UpdaterGeneratesTheTransactSqlAndTheVersionRows()
    {
        string[] sql = new ShopAzureUpdater(new ShopAzureWorker(Cnx)).SqlCommands.Select(c => c.SqlCommand).ToArray();
        string nl = Environment.NewLine;
        Assert.Equal(new[]
        {
            "ALTER TABLE dbo.client ADD points int NULL;",
            "ALTER TABLE dbo.client DROP CONSTRAINT PK_client;",
            "-- DatabaseVersion = 2" + nl + nl + "CREATE INDEX IX_client ON dbo.client (nom);",
            "INSERT dbo.DB_PROPERTIES (PropName, Value) VALUES ('DatabaseVersion', '2');",
        }, sql.Take(4));
        // Only the prefix is compared, since the value that follows is not fixed by the test.
        Assert.StartsWith("INSERT dbo.DB_PROPERTIES (PropName, Value) VALUES ('DatabaseUpdateDate', '", sql[4]);

        // When the worker reports version 1, the version row becomes an UPDATE instead of an
        // INSERT.
        sql = new ShopAzureUpdater(new ShopAzureWorker(Cnx, new DBVersion(1))).SqlCommands.Select(c => c.SqlCommand).ToArray();
        Assert.Equal("UPDATE dbo.DB_PROPERTIES SET Value='2' WHERE PropName='DatabaseVersion';", sql[3]);
    }

    [Fact]
    public void EntitiesFillTheirParametersTheAzureWay()
    {
        System.Threading.Thread.CurrentPrincipal = new ShopUser();
        // The padded name comes back trimmed, and 0 becomes DBNull, as with the static
        // FillParameter.
        Assert.Equal(new object[] { "Dupont", DBNull.Value }, new AzureClient().Valeurs(" Dupont ", 0));
        Assert.Equal(new object[] { DBNull.Value, DBNull.Value }, new AzureClientHisto().Valeurs(0m, default));
    }
}
