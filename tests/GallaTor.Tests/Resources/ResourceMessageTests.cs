using GallaTor.Extensions;
using Xunit;

namespace GallaTor.Tests.Resources;

/// <summary>Failure paths that format a resource text: the lookup works and the text comes out formatted.</summary>
public class ResourceMessageTests
{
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
        var e = Assert.Throws<OverflowException>(() => 5000.ToChiffresRomains());
        Assert.Equal("Impossible de convertir le nombre 5000 en chiffres romains, nombre trop grand.", e.Message);
    }
}
