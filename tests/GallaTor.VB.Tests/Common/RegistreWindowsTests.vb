Imports GallaTor.Common
Imports Microsoft.Win32
Imports Xunit

''' <summary>Réglages d'une application dans le registre (sous Mono : le registre propre à Mono).</summary>
Public Class RegistreWindowsTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own company key under
    ''' Software\GallaTor and runs do not see each other's values.
    ''' </summary>
    Private ReadOnly _societe As String = "Test" & Guid.NewGuid().ToString("N")

    <Fact>
    Public Sub UneOptionEstEcriteLueVerifieePuisSaSectionSupprimee()
        Dim reg As New RegistreWindows(_societe, "App")

        ' The first check writes the missing value and reports Added; the second finds it and
        ' reports Ok without overwriting, as "fr" is read back below.
        Assert.Equal(RegCheckReponse.Added, reg.CheckOption("Langue", "fr", RegistryValueKind.String))
        Assert.Equal(RegCheckReponse.Ok, reg.CheckOption("Langue", "en", RegistryValueKind.String))
        ' Section présente, valeur absente : la valeur est ajoutée.
        Assert.Equal(RegCheckReponse.Added, reg.CheckOption("Pays", "FR", RegistryValueKind.String))
        ' A DWord given as the string "3" is read back below as the number 3.
        Assert.True(reg.PutOption("Copies", "3", RegistryValueKind.DWord))

        Assert.Equal("fr", reg.GetOption("Langue", RegGetDefaultType.SZ))
        Assert.Equal(3, reg.GetOption("Copies", RegGetDefaultType.Num))
        ' La clé existe mais pas la valeur : le défaut du type demandé est rendu.
        Assert.Equal("01/01/1900 00:00", reg.GetOption("Absente", RegGetDefaultType.DateSZ))

        ' The default section lives at Software\GallaTor\<company>\App\Options; a second delete
        ' finds nothing and returns False.
        Assert.True(reg.DeleteSection("Options"))
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\GallaTor\" & _societe & "\App\Options"))
        Assert.False(reg.DeleteSection("Options"))
        Registry.CurrentUser.DeleteSubKeyTree("Software\GallaTor\" & _societe)
    End Sub

    <Fact>
    Public Sub LaCleCommuneEstVueDesAutresApplications()
        Dim section As String = _societe
        ' With the final True the value goes to the common key, which App2 reads back; with False
        ' App2 looks only in its own key and gets the default instead.
        Assert.True(New RegistreWindows(_societe, "App1").PutOption("Serveur", "localhost", RegistryValueKind.String, section, True))

        Assert.Equal("localhost", New RegistreWindows(_societe, "App2").GetOption("Serveur", RegGetDefaultType.SZ, section, True))
        Assert.NotEqual("localhost", New RegistreWindows(_societe, "App2").GetOption("Serveur", RegGetDefaultType.SZ, section, False))
        Assert.True(New RegistreWindows(_societe, "App2").DeleteSection(section, True))
    End Sub

    <Fact>
    Public Sub LesAidesDeRucheLisentLaRucheLocale()
        Dim chemin As String = "Software\GallaTor\" & _societe
        Using cle = Registry.CurrentUser.CreateSubKey(chemin & "\Setup")
            cle.SetValue("Install", 1, RegistryValueKind.DWord)
            ' An empty string value still counts as existing for RegistryValueExists below.
            cle.SetValue("Vide", "")
        End Using
        Try
            Assert.True(RegistreWindows.CheckExistsSubKey(RegistryHive.CurrentUser, chemin, "Setup"))
            Assert.False(RegistreWindows.CheckExistsSubKey(RegistryHive.CurrentUser, chemin, "Autre"))
            Assert.Equal(1, RegistreWindows.RegistryGetValue(RegistryHive.CurrentUser, chemin & "\Setup", "Install"))
            Assert.True(RegistreWindows.RegistryValueExists(RegistryHive.CurrentUser, chemin & "\Setup", "Vide"))
            ' A missing key yields False rather than an exception.
            Assert.False(RegistreWindows.RegistryValueExists(RegistryHive.CurrentUser, chemin & "\Absente", "Install"))
            ' The DWord 1 matches the string "1", so the comparison does not depend on the
            ' argument's type; 2 does not match.
            Assert.True(RegistreWindows.RegistryCheckValue(RegistryHive.CurrentUser, chemin & "\Setup", "Install", "1"))
            Assert.False(RegistreWindows.RegistryCheckValue(RegistryHive.CurrentUser, chemin & "\Setup", "Install", 2))
        Finally
            Registry.CurrentUser.DeleteSubKeyTree(chemin)
        End Try
    End Sub

End Class
