/*
 * Checks that each SQL Server entity base class turns values into save parameters the way
 * SqlServerWorker.FillParameter does. Strings are trimmed; zero numbers, empty strings and
 * DateTime.MinValue become DBNull; false stays false. The five classes give only the members their
 * bases require, with no worker and no real saving. Each adds a Valeurs method that passes its two
 * arguments through the inherited FillParameter.
 */
using System.Data;
using GallaTor.Data;
using GallaTor.Objets.Core.SqlServer;
using GallaTor.Objets.Editions;
using GallaTor.Objets.Editions.SqlServer;
using Xunit;

namespace GallaTor.Tests.Data.SqlServer;

// A program's SQL Server entities: each builds the values of its save parameters with FillParameter.

public sealed class SqlClient : SqlServerUpdatableDataEntity
{
    public override string TypeEntiteMetier => "Client";
    public override string IdentiteEntiteMetier => "1";
    protected override DBWorker UpdateDataWorker => null;
    protected override DataRow ReloadDataRow => null;
    protected override void FillEntityFromDataRow(DataRow dRow, int rowPosition) { }
    protected override bool InternalSaveEntityToDatabase(string mode) => false;
    public object[] Valeurs(string nom, int points) => new[] { FillParameter(nom), FillParameter(points) };
}

public sealed class SqlClientHisto : SqlServerUpdatableDataEntityAvecHistoMaj
{
    public override string TypeEntiteMetier => "Client";
    public override string IdentiteEntiteMetier => "1";
    protected override DBWorker UpdateDataWorker => null;
    protected override DataRow ReloadDataRow => null;
    protected override void FillEntityFromDataRow(DataRow dRow, int rowPosition) { }
    protected override bool InternalSaveEntityToDatabase(string mode) => false;
    public object[] Valeurs(string nom, DateTime dmaj) => new[] { FillParameter(nom), FillParameter(dmaj) };
}

public sealed class SqlEditHisto : SqlServerBaseEditHisto
{
    public override string TypeEntiteMetier => "Edition";
    public override string IdentiteEntiteMetier => "1";
    protected override DBWorker UpdateDataWorker => null;
    protected override DataRow ReloadDataRow => null;
    protected override bool InternalSaveEntityToDatabase(string mode) => false;
    protected override void LoadRelatedSuivis() { }
    protected override BaseModeleEdition GiveModele(int idModele) => null;
    public object[] Valeurs(long id, decimal montant) => new[] { FillParameter(id), FillParameter(montant) };
}

public sealed class SqlEditHistoSuivi : SqlServerBaseEditHistoSuivi
{
    protected override DBWorker UpdateDataWorker => null;
    protected override DataRow ReloadDataRow => null;
    protected override bool InternalSaveEntityToDatabase(string mode) => false;
    protected override byte LoadRangMaximum() => 0;
    public object[] Valeurs(byte rang, bool envoye) => new[] { FillParameter(rang), FillParameter(envoye) };
}

public sealed class SqlEditHistoView : SqlServerBaseEditHistoView
{
    public override string TypeEntiteMetier => "Edition";
    public override string IdentiteEntiteMetier => "1";
    public override string IdentifiantTiers => "T1";
    public override string DenominationTiers => "Dupont SA";
    public override string DenominationCourteTiers => "Dupont";
    public override string CommuneTiers => "Lyon";
    protected override DBWorker UpdateDataWorker => null;
    protected override DataRow ReloadDataRow => null;
    protected override void FillEntityFromDataRow(DataRow dRow, int rowPosition) { }
    protected override bool InternalSaveEntityToDatabase(string mode) => false;
    public object[] Valeurs(double taux, float poids) => new[] { FillParameter(taux), FillParameter(poids) };
}

public class SqlServerEntityTests
{
    [Fact]
    public void EntitiesFillTheirParametersTheSqlServerWay()
    {
        // A signed-in user is set on the thread before any entity is created.
        System.Threading.Thread.CurrentPrincipal = new ShopUser();
        // Surrounding spaces are trimmed, and the integer 0 becomes DBNull.
        Assert.Equal(new object[] { "Dupont", DBNull.Value }, new SqlClient().Valeurs(" Dupont ", 0));
        // An empty string and DateTime.MinValue both become DBNull.
        Assert.Equal(new object[] { DBNull.Value, DBNull.Value }, new SqlClientHisto().Valeurs("", DateTime.MinValue));
        // A nonzero long keeps its value, while a zero decimal becomes DBNull.
        Assert.Equal(new object[] { 7L, DBNull.Value }, new SqlEditHisto().Valeurs(7, 0m));
        // A zero byte becomes DBNull, but false is kept as false.
        Assert.Equal(new object[] { DBNull.Value, false }, new SqlEditHistoSuivi().Valeurs(0, false));
        // The double keeps its value, and a zero float becomes DBNull.
        Assert.Equal(new object[] { 0.5d, DBNull.Value }, new SqlEditHistoView().Valeurs(0.5, 0f));
    }
}
