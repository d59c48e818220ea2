/*
 * Exercises the entity save cycle against a throwaway MySQL database. Client maps its insert,
 * update and delete modes onto SQL run through its DBWorker, and Clients groups clients so they
 * are saved together. NewDb sets ShopUser as the thread principal and creates the client table
 * before each test. The tests check the entity's DataState, persistence flag and stored row after
 * each save. They also check that a failed save leaves the entity as it was and leaves no
 * transaction open, whether one entity or a whole collection is saved.
 */
using System.Data;
using System.Threading;
using GallaTor.Data;
using GallaTor.Objets.Core;
using GallaTor.Objets.Security;
using MySql.Data.MySqlClient;
using Xunit;

namespace GallaTor.Tests.Data;

/// <summary>A program's signed-in user.</summary>
public sealed class ShopUser : BaseUser
{
    /// <summary>
    /// The base constructor takes two strings; the insert test expects the stored UTILISATEUR value
    /// to be the first one in upper case.
    /// </summary>
    public ShopUser() : base("dupont", "test") { }

    protected override bool CheckIsVelbeTro() => false;

    protected override bool CheckIsRunningHome() => false;
}

/// <summary>A program's client, saved with its history columns.</summary>
public sealed class Client : UpdatableDataEntityAvecHistoMaj
{
    private readonly DBWorker _worker;
    private string _nom;

    public Client(DBWorker worker, string nom)
    {
        _worker = worker;
        _nom = nom;
    }

    /// <summary>
    /// DatabasePrimaryKeyValue is null until a save sets it; Id then reads 0, which matches no row
    /// because an auto-increment id starts at 1.
    /// </summary>
    public int Id => DatabasePrimaryKeyValue == null ? 0 : Convert.ToInt32(DatabasePrimaryKeyValue);

    public string Nom
    {
        get => _nom;
        set
        {
            // The change events bracket the assignment; the test expects a persisted client to go
            // from Unchanged to Modified once this setter runs.
            OnPropertyChanging(nameof(Nom));
            _nom = value;
            OnPropertyChanged(nameof(Nom));
        }
    }

    public override string TypeEntiteMetier => "Client";
    public override string IdentiteEntiteMetier => Nom;
    protected override DBWorker UpdateDataWorker => _worker;
    protected override DataRow ReloadDataRow => null;

    protected override bool InternalSaveEntityToDatabase(string mode)
    {
        switch (mode)
        {
            case "I":
                // Dcre, Dmaj, Cosu and Utilisateur are inherited from the history base class and
                // are sent as they stand on insert.
                QueryResult res = ExecuteNonQuery(CommandType.Text, "INSERT INTO client (nom, DCRE, DMAJ, COSU, UTILISATEUR) VALUES (@nom, @dcre, @dmaj, @cosu, @user)",
                    new MySqlParameter("@nom", Nom), new MySqlParameter("@dcre", Dcre), new MySqlParameter("@dmaj", Dmaj), new MySqlParameter("@cosu", Cosu), new MySqlParameter("@user", Utilisateur));
                // The new key is read with LAST_INSERT_ID on the same worker right after the
                // insert; because of the short-circuit, a failed insert returns false without
                // reading an id.
                return res.Success && ProcessEntityWithUpdateResults(res, _worker.ExecuteScalar(CommandType.Text, "SELECT LAST_INSERT_ID()"));
            case "U":
                // The update writes the current time into DMAJ instead of passing Dmaj, and it
                // selects the row by Id.
                return ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.Text, "UPDATE client SET nom=@nom, DMAJ=@dmaj, UTILISATEUR=@user WHERE id=@id",
                    new MySqlParameter("@nom", Nom), new MySqlParameter("@dmaj", DateTime.Now), new MySqlParameter("@user", Utilisateur), new MySqlParameter("@id", Id)));
            case "D":
                return ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.Text, "DELETE FROM client WHERE id=@id", new MySqlParameter("@id", Id)));
        }
        return false;
    }
}

public sealed class Clients : BaseUpdatableDataEntityCollection<Client>
{
    private readonly DBWorker _worker;

    public Clients(DBWorker worker) => _worker = worker;

    protected override DBWorker UpdateDataWorker => _worker;
}

/// <summary>
/// Sharing the Databases collection keeps xUnit from running these tests in parallel with the other
/// database test classes.
/// </summary>
[Collection("Databases")]
public class EntityTests
{
    /// <summary>
    /// The principal is set before the database and entity exist, so saves see a signed-in user.
    /// Because nom is varchar(10), the tests can make an insert fail with a longer name.
    /// </summary>
    private static MySqlTestDb NewDb()
    {
        Thread.CurrentPrincipal = new ShopUser();
        var db = new MySqlTestDb();
        db.Worker.ExecuteNonQuery(CommandType.Text, "CREATE TABLE client (id int AUTO_INCREMENT PRIMARY KEY, nom varchar(10) NOT NULL, DCRE datetime, DMAJ datetime, COSU varchar(1), UTILISATEUR varchar(10)) ENGINE=InnoDB");
        return db;
    }

    /// <summary>
    /// Returns null when no row matches, which the delete test relies on.
    /// </summary>
    private static DataRow Row(DBWorker w, int id) => w.GetDataRow(CommandType.Text, "SELECT * FROM client WHERE id=@id", new MySqlParameter("@id", id));

    [Fact]
    public void EntityIsInsertedUpdatedAndDeleted()
    {
        using MySqlTestDb db = NewDb();
        var client = new Client(db.Worker, "Dupont");

        // After a successful insert the entity is persistent and back to Unchanged, and the row's
        // UTILISATEUR holds the signed-in user's name in upper case.
        Assert.True(client.SaveToDatabase());
        Assert.True(client.EstPersistant);
        Assert.Equal(DataState.Unchanged, client.DataState);
        Assert.Equal("DUPONT", Row(db.Worker, client.Id)["UTILISATEUR"]);

        client.Nom = "Durand";
        Assert.Equal(DataState.Modified, client.DataState);
        Assert.True(client.SaveToDatabase());
        Assert.Equal("Durand", Row(db.Worker, client.Id)["nom"]);

        // The row is checked only after the SaveToDatabase that follows Delete.
        Assert.True(client.Delete());
        Assert.True(client.SaveToDatabase());
        Assert.Null(Row(db.Worker, client.Id));
        Assert.False(db.Worker.IsTransactionRunning);
    }

    [Fact]
    public void FailedSaveRollsBackAndKeepsTheEntityToSave()
    {
        using MySqlTestDb db = NewDb();
        // The 18-character name exceeds varchar(10), so the insert fails. The entity must stay
        // Added and dirty so a later save can try again, and the worker must hold no open
        // transaction.
        var client = new Client(db.Worker, "Nom bien trop long");

        Assert.False(client.SaveToDatabase());
        Assert.False(client.EstPersistant);
        Assert.Equal(DataState.Added, client.DataState);
        Assert.True(client.IsDirty);
        Assert.False(db.Worker.IsTransactionRunning);
    }

    [Fact]
    public void CollectionIsSavedInOneTransaction()
    {
        using MySqlTestDb db = NewDb();
        // The collection initializer calls Add for each client, so both are saved by the single
        // SaveToDatabase below.
        var clients = new Clients(db.Worker) { new Client(db.Worker, "Dupont"), new Client(db.Worker, "Martin") };
        Assert.True(clients.SaveToDatabase());
        Assert.False(clients.IsDirty);
        Assert.Equal(2L, db.Worker.ExecuteScalar(CommandType.Text, "SELECT COUNT(*) FROM client"));

        // One client is modified and one new client has a name that is too long. The failing
        // insert must also undo the update, leaving the old name and a count of 2.
        clients[0].Nom = "Durand";
        clients.Add(new Client(db.Worker, "Nom bien trop long"));
        Assert.False(clients.SaveToDatabase());
        Assert.Equal("Dupont", Row(db.Worker, clients[0].Id)["nom"]);
        Assert.Equal(2L, db.Worker.ExecuteScalar(CommandType.Text, "SELECT COUNT(*) FROM client"));
        Assert.False(db.Worker.IsTransactionRunning);
    }
}
