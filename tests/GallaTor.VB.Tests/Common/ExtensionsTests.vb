Imports System.IO
Imports GallaTor.Common
Imports GallaTor.Objets.References
Imports Xunit

''' <summary>Module d'extensions Visual Basic (GallaTor.Common.Extensions).</summary>
Public Class ExtensionsTests

    <Fact>
    Public Sub LesTextesSontFormatesEtLimites()
        ' A Visual Basic literal keeps backslash-n as two plain characters, so ToFormatInvariant
        ' must turn them into Environment.NewLine before filling {0}.
        Assert.Equal("a" & Environment.NewLine & "b 7", "a\nb {0}".ToFormatInvariant(7))
        ' " abc " is trimmed to "abc" and then padded on the right with '*' up to length 5.
        Assert.Equal("abc**", " abc ".ToLimitedString(5, "*"c))
        Assert.Equal("Jean Dupont", "JEAN DUPONT".ToTitleCase())
        ' 12345678901 is beyond Int32 range; it equals 7 × 1763668414 + 3, hence 3.
        Assert.Equal(3, "12345678901".ToModulo(7))
        Assert.Equal(1234, "1234567891234".ToModulo(10000))
    End Sub

    <Fact>
    Public Sub LesArrondisMontentAuMilieu()
        ' Midpoints round away from zero: banker's rounding would give 2 here and 1.24 on the next
        ' line.
        Assert.Equal(3D, 2.5D.Arrondi())
        Assert.Equal(1.25D, 1.245D.Arrondi(2))
        Assert.Equal(1.5D, 1.5D.TrimUnnecessaryZeros())
        Assert.Equal(2, 1.25D.NombreDecimales())
    End Sub

    <Fact>
    Public Sub LesChiffresRomainsSontEcrits()
        Assert.Equal("MCMXCIV", 1994.ToChiffresRomains())
        Assert.Equal("MMMCMXCIX", 3999.ToChiffresRomains())
        ' 3999 is the largest value accepted; 4000 must raise OverflowException with the number in
        ' its message.
        Dim ex = Assert.Throws(Of OverflowException)(Function() 4000.ToChiffresRomains())
        Assert.Contains("4000", ex.Message)
    End Sub

    <Fact>
    Public Sub LesDepartementsSontLusEtNommes()
        ' The department comes from the first two digits, 75 here; the non-numeric prefix "2A"
        ' maps to NonDefini.
        Assert.Equal(Departement.Paris, "75012".ToDepartement())
        Assert.Equal(Departement.NonDefini, "2A".ToDepartement())
        Assert.Equal("Paris", Departement.Paris.ToDepartementString())
        Assert.Equal("Toutes régions", Departement.TouteRegion.ToDepartementString())
    End Sub

    <Fact>
    Public Sub UneChaineDeConnexionEstDecoupee()
        ' Each pair splits at its first equals sign only, so "a=b" stays whole, and a key with no
        ' equals sign maps to an empty string.
        Dim cnx = "Server=localhost;Password=a=b;Database".ParseConnectionString()
        Assert.Equal("localhost", cnx("Server"))
        Assert.Equal("a=b", cnx("Password"))
        Assert.Equal("", cnx("Database"))
    End Sub

    <Fact>
    Public Sub UnDossierEstCopieEtSesFichiersHaches()
        ' The GUID-named temp folder keeps runs apart and is deleted in Finally even when an
        ' assertion fails.
        Dim racine As New DirectoryInfo(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")))
        Try
            Directory.CreateDirectory(Path.Combine(racine.FullName, "src", "sous", "vide"))
            File.WriteAllText(Path.Combine(racine.FullName, "src", "sous", "a.txt"), "abc")

            Dim dest As New DirectoryInfo(Path.Combine(racine.FullName, "dest"))
            Call New DirectoryInfo(Path.Combine(racine.FullName, "src")).CopyToRecursively(dest)

            Dim copie As New FileInfo(Path.Combine(dest.FullName, "sous", "a.txt"))
            ' The expected value is the upper-case hex MD5 digest of the "abc" written above, so
            ' the copied content must be intact.
            Assert.Equal("900150983CD24FB0D6963F7D28E17F72", copie.ToMD5Hash())
            Assert.True(Directory.Exists(Path.Combine(dest.FullName, "sous", "vide")))

            Directory.CreateDirectory(Path.Combine(racine.FullName, "src", "x", "y"))
            ' Once y is removed, x is empty and goes too, as does "vide", leaving "sous" alone
            ' with no subfolders.
            Call New DirectoryInfo(Path.Combine(racine.FullName, "src")).RemoveEmptyDirectories()
            Assert.Equal({Path.Combine(racine.FullName, "src", "sous")}, Directory.GetDirectories(Path.Combine(racine.FullName, "src")))
            Assert.Empty(Directory.GetDirectories(Path.Combine(racine.FullName, "src", "sous")))
        Finally
            racine.Delete(True)
        End Try
    End Sub

    <Fact>
    Public Sub UnTypeSansConstructeurVideEstSignale()
        Assert.IsType(Of System.Text.StringBuilder)(GetType(System.Text.StringBuilder).CreateInstance())
        ' Uri has no parameterless constructor, so the failure must surface as TypeLoadException
        ' naming the full type.
        Dim ex = Assert.Throws(Of TypeLoadException)(Function() GetType(Uri).CreateInstance())
        Assert.Equal("Erreur en instanciant un objet du type System.Uri", ex.Message)
    End Sub

    <Fact>
    Public Sub UneRessourceAbsenteNommeLeFichierEtLAssembly()
        Dim ass = GetType(RegistreWindows).Assembly
        ' The exception must carry the resource name in FileName and the assembly's full name in
        ' its message.
        Dim ex = Assert.Throws(Of FileNotFoundException)(Function() ass.GiveRessourceFile("Absente.xml"))
        Assert.Equal("Fichier Absente.xml non trouvé dans l'assembly " & ass.FullName, ex.Message)
        Assert.Equal("Absente.xml", ex.FileName)
    End Sub

End Class
