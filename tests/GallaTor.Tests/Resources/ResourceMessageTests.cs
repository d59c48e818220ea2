/*
 * Triggers one failure in each of five areas (string conversion, type instantiation, Roman
 * numerals, calendar year ranges and update publications). Each test checks the exception type and
 * the exact French message, which shows that the resource text was found and that its placeholders
 * were filled with the offending values.
 */
using GallaTor.Extensions;
using GallaTor.TimeDateHelpers;
using GallaTor.Update;
using Xunit;

namespace GallaTor.Tests.Resources;

/// <summary>Failure paths that format a resource text: the lookup works and the text comes out formatted.</summary>
public class ResourceMessageTests
{
    /// <summary>
    /// Abstract, so CreateInstance cannot build it.
    /// </summary>
    private abstract class NotCreatable
    {
    }

    [Fact]
    public void ConversionErrorsFormatTheirText()
    {
        var e = Assert.Throws<InvalidCastException>(() => "douze".ToInt());
        Assert.Equal("Impossible de convertir le type de la propriété sText (valeur douze) en entier.", e.Message);
    }

    [Fact]
    public void InstantiationErrorsFormatTheirText()
    {
        var e = Assert.Throws<TypeLoadException>(() => typeof(NotCreatable).CreateInstance());
        Assert.Equal("Erreur en instanciant un objet du type " + typeof(NotCreatable).FullName, e.Message);
    }

    [Fact]
    public void OverflowErrorsFormatTheirText()
    {
        // 5000 is outside the range that ToChiffresRomains accepts, so it raises
        // OverflowException.
        var e = Assert.Throws<OverflowException>(() => 5000.ToChiffresRomains());
        Assert.Equal("Impossible de convertir le nombre 5000 en chiffres romains, nombre trop grand.", e.Message);
    }

    [Fact]
    public void CalendarArgumentErrorsFormatTheirText()
    {
        var e = Assert.Throws<ArgumentException>(() => Annee.GetAnnees(2025, 2024));
        Assert.Equal("L'année de début 2025 est plus grande que l'année de fin 2024", e.Message);
    }

    [Fact]
    public void UpdateErrorsFormatTheirText()
    {
        // A new Guid name in the temp folder gives a zip path that does not exist, and LoadZipFile
        // reports it with its full path.
        var zip = new FileInfo(Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".zip"));
        var e = Assert.Throws<InvalidOperationException>(() => new Publication("App").LoadZipFile(zip));
        Assert.Equal("'" + zip.FullName + "' n'existe pas.", e.Message);
    }
}
