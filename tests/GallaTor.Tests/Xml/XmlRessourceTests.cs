/*
 * Tests loading an XML file embedded in the test assembly by resource name. `Valeur` returns the
 * text of a root child element.
 */
using System.IO;
using System.Reflection;
using GallaTor.Xml;
using Xunit;

namespace GallaTor.Tests.Xml;

public sealed class ParametresFile(string name) : BaseXmlRessourceFile(Assembly.GetExecutingAssembly(), name)
{
    /// <summary>
    /// Returns null when the root has no element with that name.
    /// </summary>
    public string Valeur(string element) => XmlDocument.Root.Element(element)?.Value;
}

public class XmlRessourceTests
{
    [Fact]
    public void EmbeddedXmlResourceIsRead()
    {
        Assert.Equal("127.0.0.1", new ParametresFile("GallaTor.Tests.Xml.Parametres.xml").Valeur("Serveur"));
        // An unknown resource name throws already in the constructor.
        Assert.Throws<FileNotFoundException>(() => new ParametresFile("Absent.xml"));
    }
}
