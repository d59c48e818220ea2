/*
 * Checks the file-based data helpers in a fresh temporary directory: delimited text read into a
 * DataSet, a DataSet stored in and reread from XML, a DataRow written as JSON, and a file zipped,
 * unzipped and copied. It also checks that empty directories are pruned. xUnit builds a new
 * instance for each test, so each test gets its own directory, which Dispose deletes with its
 * contents.
 */
using System;
using System.Data;
using System.IO;
using System.Text.Json;
using GallaTor.Data.Common;
using GallaTor.Extensions;
using GallaTor.Text.Json.Converters;
using GallaTor.Wrappers;
using Xunit;

namespace GallaTor.Tests.Data;

/// <summary>
/// Joins the MessageLogger collection, whose tests xUnit runs one after another rather than in
/// parallel.
/// </summary>
[Collection("MessageLogger")]
public sealed class DataFileTests : IDisposable
{
    private readonly string _dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "gt-data-" + Guid.NewGuid().ToString("N"))).FullName;

    public void Dispose() => Directory.Delete(_dir, true);

    [Fact]
    public void DelimitedTextBecomesADataSet()
    {
        var file = Path.Combine(_dir, "clients.csv");
        // The header has a space, an accent and a repeated Nom, and a blank line sits between the
        // two data rows.
        File.WriteAllText(file, "N° client;Nom;Prénom;Nom\n1;Dupont;Jean;D\n\n2;Martin;Léa;M\n");

        using var ds = TextToDataSet.Convert(file, "Clients", ";");

        var table = ds.Tables["Clients"];
        // The space becomes an underscore, é loses its accent while ° stays, and the second Nom
        // gets the suffix _1. The blank line gives no row.
        Assert.Equal(["N°_client", "Nom", "Prenom", "Nom_1"], new[] { table.Columns[0].ColumnName, table.Columns[1].ColumnName, table.Columns[2].ColumnName, table.Columns[3].ColumnName });
        Assert.Equal(2, table.Rows.Count);
        Assert.Equal("Léa", table.Rows[1]["Prenom"]);
    }

    [Fact]
    public void XmlWorkerStoresAndReadsADataSet()
    {
        var worker = new XmlWorker(Path.Combine(_dir, "stock.xml"));
        Assert.Null(worker.DataSet);
        // Before anything is saved, the XML file does not exist, so there is no DataSet and the
        // check fails.
        Assert.False(worker.CheckConnection());

        using var ds = new DataSet("Stock");
        var table = ds.Tables.Add("Article");
        table.Columns.Add("Code");
        table.Columns.Add("Quantite");
        table.Rows.Add("A1", "12");
        worker.SaveDataSet(ds);

        Assert.True(worker.CheckConnection());
        Assert.Equal("12", worker.DataSet.Tables["Article"].Rows[0]["Quantite"]);
    }

    [Fact]
    public void DataRowWrittenAsJsonObject()
    {
        var table = new DataTable("T");
        table.Columns.Add("Code");
        table.Columns.Add("Prix", typeof(decimal));
        var row = table.Rows.Add("A1", DBNull.Value);
        var options = new JsonSerializerOptions();
        options.Converters.Add(new DataRowConverter());

        Assert.Equal("{\"Code\":\"A1\",\"Prix\":null}", JsonSerializer.Serialize(row, options));
        Assert.Throws<NotSupportedException>(() => JsonSerializer.Deserialize<DataRow>("{}", options));
    }

    [Fact]
    public void ZipWrapperArchivesAndExtractsAFile()
    {
        var fs = new System.IO.Abstractions.FileSystem();
        File.WriteAllText(Path.Combine(_dir, "note.txt"), "contenu");
        var zip = new ZipFileWrapper(fs.FileInfo.New(Path.Combine(_dir, "note.zip")));

        zip.CreateArchiveFromFile(fs.FileInfo.New(Path.Combine(_dir, "note.txt")));
        using (var archive = System.IO.Compression.ZipFile.Open(Path.Combine(_dir, "note.zip"), System.IO.Compression.ZipArchiveMode.Update))
        {
            // A directory entry is added, so extraction must cope with an entry that has no file
            // content.
            archive.CreateEntry("dossier/");
        }
        var dest = fs.Directory.CreateDirectory(Path.Combine(_dir, "extrait"));
        zip.ExtractToDirectory(dest);

        Assert.Equal("contenu", File.ReadAllText(Path.Combine(dest.FullName, "note.txt")));
    }

    [Fact]
    public void FileCopyGivesTheCopy()
    {
        File.WriteAllText(Path.Combine(_dir, "source.txt"), "contenu");

        var copie = new FileInfoProvider(Path.Combine(_dir, "source.txt")).CopyTo(Path.Combine(_dir, "copie.txt"));

        Assert.Equal(Path.Combine(_dir, "copie.txt"), copie.FullName);
    }

    [Fact]
    public void EmptyDirectoriesAreRemovedUpTheChain()
    {
        Directory.CreateDirectory(Path.Combine(_dir, "vide", "x", "y"));
        Directory.CreateDirectory(Path.Combine(_dir, "plein", "z"));
        File.WriteAllText(Path.Combine(_dir, "plein", "note.txt"), "contenu");

        // Expected: vide and its empty chain go, z inside plein goes, plein stays because it holds
        // a file, and the temporary root itself stays.
        new DirectoryInfo(_dir).RemoveEmptyDirectories();

        Assert.Equal([Path.Combine(_dir, "plein")], Directory.GetDirectories(_dir));
        Assert.Empty(Directory.GetDirectories(Path.Combine(_dir, "plein")));
    }
}
