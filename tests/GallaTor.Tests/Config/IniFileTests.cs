/*
 * Checks IniFile against real temporary files. Typed values and key comments written by one
 * instance are read back by a fresh one, keys and sections are renamed and removed, and another
 * file is merged in. A missing file yields the defaults passed in.
 */
using GallaTor.Config;
using Xunit;

namespace GallaTor.Tests.Config;

public class IniFileTests
{
    [Fact]
    public void TypedValuesAndCommentsRoundTripThroughTheFile()
    {
        string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".ini");
        try
        {
            // No save call follows, so the fresh instance below sees these values only if this
            // instance, built with true, writes them out itself.
            var ini = new IniFile(path, true);
            ini.SetString("Général", "Nom", "Dupont", "le nom");
            ini.SetInteger("Général", "Age", 42);
            ini.SetBoolean("Options", "Actif", true);
            ini.SetDouble("Options", "Taux", 1.5);
            // A 29 February checks that the date survives its written form in a leap year.
            ini.SetDate("Options", "Debut", new DateTime(2024, 2, 29));

            var reread = new IniFile(path);
            Assert.Equal("Dupont", reread.GetString("Général", "Nom"));
            Assert.Equal(42, reread.GetInteger("Général", "Age"));
            Assert.True(reread.GetBoolean("Options", "Actif"));
            Assert.Equal(1.5, reread.GetDouble("Options", "Taux"));
            Assert.Equal(new DateTime(2024, 2, 29), reread.GetDate("Options", "Debut"));
            Assert.Contains("le nom", reread.GetKeyComments("Général", "Nom"));
        }
        finally
        {
            File.Delete(path);
        }
    }

    [Fact]
    public void KeysAndSectionsAreRenamedRemovedAndMerged()
    {
        string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".ini");
        string global = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".ini");
        try
        {
            File.WriteAllLines(global, ["[Base]", "Serveur=global", "Port=5432", "[Autre]", "Cle=1"]);
            var ini = new IniFile(path, true);
            ini.SetString("Base", "Serveur", "local");
            ini.SetString("Base", "Ancien", "x");
            ini.SetString("Vieux", "A", "1");

            ini.RenameKey("Base", "Ancien", "Nouveau");
            ini.RenameSection("Vieux", "Neuf");
            Assert.Equal("x", ini.GetString("Base", "Nouveau"));
            Assert.Equal("1", ini.GetString("Neuf", "A"));

            ini.RemoveKey("Base", "Nouveau");
            ini.RemoveSection("Neuf");
            // The merge must keep the local Serveur value, as the assertions below show, while
            // adding the global Port key and the whole Autre section.
            ini.MergeFile(global);

            var reread = new IniFile(path);
            Assert.Equal("local", reread.GetString("Base", "Serveur"));
            Assert.Equal(5432, reread.GetInteger("Base", "Port"));
            Assert.Equal(1, reread.GetInteger("Autre", "Cle"));
            // Removed keys and sections fall back to the default passed in.
            Assert.Equal("absent", reread.GetString("Base", "Nouveau", "absent"));
            Assert.Equal("absent", reread.GetString("Neuf", "A", "absent"));
        }
        finally
        {
            File.Delete(path);
            File.Delete(global);
        }
    }

    [Fact]
    public void AMissingFileGivesTheDefault()
    {
        // The file does not exist, so each read gives the default passed in.
        var ini = new IniFile(Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".ini"));
        Assert.Equal("defaut", ini.GetString("S", "K", "defaut"));
        Assert.Equal(7, ini.GetInteger("S", "K", 7));
    }
}
