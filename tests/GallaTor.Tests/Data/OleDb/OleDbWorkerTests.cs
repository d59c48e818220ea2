/*
 * Checks that OLE DB connection strings built by OleDBWorker read back into provider, data source,
 * user, password and extra settings, and that a null connection string is refused.
 */
using GallaTor.Data.Common;
using Xunit;

namespace GallaTor.Tests.Data.OleDb;

/// <summary>A program's OLE DB worker. Mono has no OLE DB: no connection is ever created here.</summary>
public sealed class ShopOleDbWorker : OleDBWorker
{
    public ShopOleDbWorker(string connectionString) : base(connectionString, "shop", null) { }
}

public class OleDbWorkerTests
{
    [Fact]
    public void BuiltConnectionStringsParseBack()
    {
        var w = new ShopOleDbWorker(OleDBWorker.BuildConnectionString("Microsoft.ACE.OLEDB.12.0", "C:\\data\\shop.accdb", ";Persist Security Info=False;", "dupont", "secret"));
        Assert.Equal(("Microsoft.ACE.OLEDB.12.0", "C:\\data\\shop.accdb", "dupont", "secret", ";Persist Security Info=False"), (w.Provider, w.DataSource, w.User, w.Pwd, w.ComplementChaineConnexion));

        // User Id and Password appended after the built string are still picked up, and the extra
        // settings read earlier are kept.
        w.ChaineConnexion = OleDBWorker.BuildConnectionString("SQLOLEDB", "srv", w.ComplementChaineConnexion) + ";User Id=martin;Password=x";
        Assert.Equal(("SQLOLEDB", "srv", "martin", "x", ";Persist Security Info=False"), (w.Provider, w.DataSource, w.User, w.Pwd, w.ComplementChaineConnexion));
        Assert.Throws<ArgumentNullException>(() => w.ChaineConnexion = null);
    }
}
