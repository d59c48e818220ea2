/*
 * Tests the data-entity base classes through Client, an UpdatableDataEntity filled from a row of
 * an in-memory table; its reload row and update worker are null and its save returns false. The
 * first test follows one entity through change tracking, validation, copying and a binary round
 * trip. The second fills a DataEntityCollection from the same table and checks sorting, selection,
 * moves, key and Guid lookups, copies, and a round trip that keeps removed items.
 */
using System.ComponentModel;
using System.Data;
using System.Runtime.Serialization;
using GallaTor.Data;
using GallaTor.FastSerializer;
using GallaTor.Objets.Core;
using Xunit;

namespace GallaTor.Tests.Objets;

/// <summary>
/// Entité d'un programme : un client lu depuis une ligne de table (jamais enregistré ici).
/// </summary>
[Serializable]
public sealed class Client : UpdatableDataEntity
{
    private string _nom;
    private int _age;

    public Client() { }
    private Client(DataRow row, int position) : base(row, position) { }
    /// <summary>
    /// The position argument goes to the base constructor; FillEntityFromDataRow here does not read
    /// it.
    /// </summary>
    internal static Client FromRow(DataRow row) => new Client(row, 1);
    /// <summary>
    /// Deserialization constructor, needed when BinaryFormatter rebuilds a Client in RoundTrip.
    /// </summary>
    private Client(SerializationInfo info, StreamingContext context) : base(info, context) { }

    public string Nom
    {
        get => _nom;
        // Raising PropertyChanging before the assignment and PropertyChanged after it gives the
        // "-Nom" then "+Nom" order that the test checks.
        set { OnPropertyChanging(nameof(Nom)); _nom = value; OnPropertyChanged(nameof(Nom)); }
    }

    public int Age => _age;
    public object Cle => DatabasePrimaryKeyValue;
    public override string TypeEntiteMetier => "Client";
    public override string IdentiteEntiteMetier => _nom;
    protected override DataRow ReloadDataRow => null;
    protected override DBWorker UpdateDataWorker => null;
    protected override bool InternalSaveEntityToDatabase(string mode) => false;

    protected override void FillEntityFromDataRow(DataRow dRow, int rowPosition)
    {
        // The key is passed through SetObjectDatabasePrimaryKeyValue so that Cle and the
        // collection's key lookup can see it. Each cast throws if its column holds DBNull or a
        // value of another type.
        SetObjectDatabasePrimaryKeyValue(dRow["Id"]);
        _nom = (string)dRow["Nom"];
        _age = (int)dRow["Age"];
    }

    protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
    {
        // Base data is written first and read first. The serialize and deserialize pair must
        // handle the same fields, in the same order and with matching encodings, or the stream is
        // misread; this is what carries the name and age into copies.
        base.InternalSerializeOwnedData(writer, context);
        writer.WriteOptimized(_nom);
        writer.WriteOptimized(_age);
    }

    protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
    {
        base.InternalDeserializeOwnedData(reader, context);
        _nom = reader.ReadOptimizedString();
        _age = reader.ReadOptimizedInt32();
    }

    /// <summary>
    /// The rows are out of key order (keys 3, 1, 2; ages 41, 29, 35), so a row's position, its key
    /// and its sorted place can all be told apart.
    /// </summary>
    internal static DataTable Table()
    {
        var table = new DataTable();
        table.Columns.Add("Id", typeof(long));
        table.Columns.Add("Nom", typeof(string));
        table.Columns.Add("Age", typeof(int));
        table.Rows.Add(3L, "Martin", 41);
        table.Rows.Add(1L, "Bernard", 29);
        table.Rows.Add(2L, "Dubois", 35);
        return table;
    }
}

public class EntityTests
{
    [Fact]
    public void EntityLoadedFromARowTracksChangesAndRoundTrips()
    {
        // Row 0 has key 3. An entity built from a row counts as persistent and starts Unchanged.
        var client = Client.FromRow(Client.Table().Rows[0]);
        Assert.True(client.EstPersistant);
        Assert.Equal(DataState.Unchanged, client.DataState);
        Assert.False(client.IsDataLoading);
        Assert.Equal(3L, client.Cle);
        Assert.Equal("Client Martin", client.EntiteMetier);
        Assert.True(client.IsAllowedModification);

        var changes = new List<string>();
        client.PropertyChanging += (s, e) => changes.Add("-" + e.PropertyName);
        client.PropertyChanged += (s, e) => changes.Add("+" + e.PropertyName);
        client.Nom = "Martine";
        client.Selected = false;
        // Other property names may also be raised, so only Nom and Selected are kept, and the test
        // checks their relative order.
        Assert.Equal(new[] { "-Nom", "+Nom", "-Selected", "+Selected" }, changes.Where(c => c.EndsWith("Nom") || c.EndsWith("Selected")));
        Assert.Equal(DataState.Modified, client.DataState);

        client.Validator = () => client.Nom.Length > 2;
        Assert.True(client.Validate());
        // The Validator still passes, since "Martine" is longer than 2 characters, but this
        // handler sets Validated to false because age 41 is not under 40. Validate then returns
        // false and ValidationFailed fires once.
        client.Validating += (s, e) => e.Validated = client.Age < 40;
        var echecs = 0;
        client.ValidationFailed += (s, e) => echecs++;
        Assert.False(client.Validate());
        Assert.Equal(1, echecs);

        client.Tag = new DateTime(2024, 12, 30);
        // Both GetCopy and the binary round trip must give a new instance that keeps ObjectId,
        // key, data state, selection and Tag.
        foreach (Client copie in new[] { (Client)client.GetCopy(), (Client)CalendrierTests.RoundTrip(client) })
        {
            Assert.NotSame(client, copie);
            Assert.Equal(client.ObjectId, copie.ObjectId);
            Assert.Equal("Martine", copie.Nom);
            Assert.Equal(41, copie.Age);
            Assert.Equal(3L, copie.Cle);
            Assert.True(copie.EstPersistant);
            Assert.Equal(DataState.Modified, copie.DataState);
            Assert.False(copie.Selected);
            Assert.Equal(client.Tag, copie.Tag);
        }
    }

    [Fact]
    public void CollectionFilledFromATableIsSortedSelectedAndNavigated()
    {
        var clients = DataEntityCollection<Client>.NewInstance();
        var changes = new List<ListChangedType>();
        clients.ListChanged += (s, e) => changes.Add(e.ListChangedType);
        // Filling from the table raises a single Reset, not one event per row.
        clients.Fill(true, Client.Table());
        Assert.Equal("Reset", string.Join(" ", changes));
        Assert.Equal(3, clients.Count);
        // Key 2 is the third row of the table, so its index is 2.
        Assert.Equal(2, clients.FindObjectIndexByDatabasePrimaryKey(2L));

        ((IBindingList)clients).ApplySort(TypeDescriptor.GetProperties(typeof(Client))["Age"], ListSortDirection.Ascending);
        // Ages 29, 35 and 41 set the ascending order. Sorting again by name, descending, then puts
        // the key-3 row first and the key-2 row at index 1.
        Assert.Equal(new[] { "Bernard", "Dubois", "Martin" }, clients.Select(c => c.Nom));
        ((IBindingList)clients).ApplySort(TypeDescriptor.GetProperties(typeof(Client))["Nom"], ListSortDirection.Descending);
        Assert.Equal("Martin", clients[0].Nom);

        clients.SelectNone();
        clients[1].Selected = true;
        Assert.Equal(1, clients.NombreTotalSelectionne);
        Assert.Equal("Dubois", clients.SelectedItems.Single().Nom);

        Client dubois = clients[1];
        changes.Clear();
        // Moving index 1 to the previous place is reported as a deletion followed by an addition,
        // and the item ends at index 0.
        clients.MoveItem(dubois, CollectionItemMovingDirection.Previous);
        Assert.Equal("ItemDeleted ItemAdded", string.Join(" ", changes));
        Assert.Equal(0, clients.FindObjectIndexByGuid(dubois.ObjectId));
        // With true, the lookup returns a copy rather than the stored instance.
        Client copie = clients.FindObjectByGuid(dubois.ObjectId, true);
        Assert.NotSame(dubois, copie);
        Assert.Equal("Dubois", copie.Nom);

        Assert.Equal(clients.Select(c => c.Nom), ((DataEntityCollection<Client>)clients.Copy()).Select(c => c.Nom));
        // The removed item leaves the list but is kept in RemovedItems, and the round trip keeps
        // both the remaining order and the removed item.
        clients.Remove(dubois);
        var relue = (DataEntityCollection<Client>)CalendrierTests.RoundTrip(clients);
        Assert.Equal(new[] { "Martin", "Bernard" }, relue.Select(c => c.Nom));
        Assert.Equal("Dubois", relue.RemovedItems.Single().Nom);
    }
}
