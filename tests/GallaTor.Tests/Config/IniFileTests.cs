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
            var ini = new IniFile(path, true);
            ini.SetString("Général", "Nom", "Dupont", "le nom");
            ini.SetInteger("Général", "Age", 42);
            ini.SetBoolean("Options", "Actif", true);
            ini.SetDouble("Options", "Taux", 1.5);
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
    public void AMissingFileGivesTheDefault()
    {
        var ini = new IniFile(Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".ini"));
        Assert.Equal("defaut", ini.GetString("S", "K", "defaut"));
        Assert.Equal(7, ini.GetInteger("S", "K", 7));
    }
}
