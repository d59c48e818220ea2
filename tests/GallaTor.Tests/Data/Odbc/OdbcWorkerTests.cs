/*
 * Tests the ODBC worker. Connection strings built in the DSN form and in the driver form are read
 * back into their parts. Queries, parameters and transactions are run on MariaDB through its ODBC
 * driver, first with a driver connection string and then through a data source declared in an ini
 * file.
 */
using System.Data;
using System.Data.Odbc;
using GallaTor.Data.Common;
using Xunit;

namespace GallaTor.Tests.Data.Odbc;

/// <summary>A program's ODBC worker.</summary>
public sealed class ShopOdbcWorker : OdbcWorker
{
    public ShopOdbcWorker(string connectionString) : base(connectionString, "shop", null) { }
}

[Collection("Databases")]
public class OdbcWorkerTests
{
    [Fact]
    public void DsnAndDriverFormsParseBack()
    {
        // In the DSN form the driver, data file and extra-settings parts read back empty.
        var w = new ShopOdbcWorker(OdbcWorker.BuildConnectionString("Boutique", "dupont", "secret"));
        Assert.Equal(("Boutique", "dupont", "secret", "", "", ""), (w.Dsn, w.User, w.Pwd, w.Driver, w.DataFile, w.ComplementChaineConnexion));

        // The driver name reads back wrapped in braces, and the extra settings keep their leading
        // semicolon but lose the trailing one.
        w.ChaineConnexion = OdbcWorker.BuildConnectionString("Microsoft Access Driver (*.mdb)", "C:\\data\\shop.mdb", "dupont", "secret", ";ExtendedAnsiSQL=1;");
        Assert.Equal(("", "dupont", "secret", "{Microsoft Access Driver (*.mdb)}", "C:\\data\\shop.mdb", ";ExtendedAnsiSQL=1"), (w.Dsn, w.User, w.Pwd, w.Driver, w.DataFile, w.ComplementChaineConnexion));
    }

    [Fact]
    public void QueriesAndATransactionOnMariaDbThroughTheOdbcDriver()
    {
        using var db = new MySqlTestDb();
        // The data file argument is empty; server, port and database are passed through the extra
        // settings.
        var w = new ShopOdbcWorker(OdbcWorker.BuildConnectionString("MariaDB Unicode", "", DbServers.MySqlUser, DbServers.MySqlPassword,
            ";Server=" + DbServers.MySqlHost + ";Port=" + DbServers.MySqlPort + ";Database=" + db.Name));
        Assert.True(w.ExecuteNonQuery(CommandType.Text, "CREATE TABLE client (id int PRIMARY KEY, nom varchar(50)) ENGINE=InnoDB").Success);

        Guid uid = w.BeginTransaction();
        // ODBC parameters are positional: the ? markers take the parameters in order, whatever
        // their names.
        Assert.Equal(1, w.ExecuteNonQuery(CommandType.Text, "INSERT INTO client VALUES (?, ?)", new OdbcParameter("id", 1), new OdbcParameter("nom", "Dupont")).NbRecords);
        w.RollbackTransaction(uid);
        // The rolled-back insert leaves no row, so GetDataRow returns null.
        Assert.Null(w.GetDataRow(CommandType.Text, "SELECT nom FROM client WHERE id=?", new OdbcParameter("id", 1)));

        uid = w.BeginTransaction();
        w.ExecuteNonQuery(CommandType.Text, "INSERT INTO client VALUES (?, ?)", new OdbcParameter("id", 2), new OdbcParameter("nom", "Martin"));
        w.CommitTransaction(uid);
        Assert.Equal("Martin", w.GetDataTable(CommandType.Text, "SELECT nom FROM client").Rows[0]["nom"]);
        Assert.Equal(1L, Convert.ToInt64(w.ExecuteScalar(CommandType.Text, "SELECT COUNT(*) FROM client")));

        // The DSN form, the data source being declared in the user's ODBC settings.
        string ini = Path.Combine(Path.GetTempPath(), "gallator-odbc.ini");
        File.WriteAllText(ini, "[Boutique]\nDriver=MariaDB Unicode\nServer=" + DbServers.MySqlHost + "\nPort=" + DbServers.MySqlPort + "\nDatabase=" + db.Name + "\n");
        // ODBCINI points the driver manager at this file, so the data source can be found by its
        // name alone.
        Environment.SetEnvironmentVariable("ODBCINI", ini);
        var dsn = new ShopOdbcWorker(OdbcWorker.BuildConnectionString("Boutique", DbServers.MySqlUser, DbServers.MySqlPassword));
        Assert.Equal("Martin", dsn.ExecuteScalar(CommandType.Text, "SELECT nom FROM client WHERE id=?", new OdbcParameter("id", 2)));
    }
}
