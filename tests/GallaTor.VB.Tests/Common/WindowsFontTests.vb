Imports GallaTor.Common
Imports GallaTor.UI.Core
Imports Xunit

''' <summary>Polices du poste : la vérification et les messages adressés par UserMessage.</summary>
Public Class WindowsFontTests

    ''' <summary>Affichage des messages d'un programme qui les retient.</summary>
    Private NotInheritable Class MessagesRetenus
        Inherits BaseUserMessage

        ''' <summary>
        ''' Keeps every message in the order it arrived.
        ''' </summary>
        Public ReadOnly Recus As New List(Of UserMessageEventArgs)

        Protected Overrides ReadOnly Property InnerLogWriter As BaseLogWriter
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Answering No to every question lets the tests reach each prompt without any font being
        ''' installed or removed.
        ''' </summary>
        Protected Overrides Sub OnMessage(eMessageArgs As UserMessageEventArgs)
            Recus.Add(eMessageArgs)
            eMessageArgs.Reponse = UserMessageResponse.No
        End Sub
    End Class

    <Fact>
    Public Sub LesPolicesInstalleesSontVerifiees()
        ' Takes the first installed font, so the test needs at least one font on the machine.
        Dim installee As String = WindowsFont.InstalledFonts(0)
        Assert.True(WindowsFont.CheckFont(installee))
        Assert.False(WindowsFont.CheckFont("Police absente " & Guid.NewGuid().ToString()))
    End Sub

    <Fact>
    Public Sub LesDemandesSontAdresseesParUserMessage()
        Dim messages As New MessagesRetenus()
        ' Initialize is a shared call, so each test routes all five arguments to a fresh recorder
        ' before using WindowsFont.
        UserMessage.Initialize(messages, messages, messages, messages, messages)

        ' Police déjà installée, ou absente à supprimer : rien n'est demandé.
        WindowsFont.InstallFont(WindowsFont.InstalledFonts(0), "X (TrueType)", "x.ttf")
        WindowsFont.RemoveFont("Police absente", "X (TrueType)", "x.ttf")
        Assert.Empty(messages.Recus)

        ' The font file does not exist, so exactly one Critical message is sent and no question is
        ' asked.
        WindowsFont.InstallFont("Police absente", "Police absente (TrueType)", "absente.ttf")
        Dim recu = Assert.Single(messages.Recus)
        Assert.Equal(UserMessageType.Critical, recu.TypeMessage)
        Assert.Equal("Missing File", recu.Titre)
        Assert.Equal("File not found, you have to install font manually", recu.Message)
        Assert.Throws(Of ArgumentNullException)(Sub() WindowsFont.InstallFont(Nothing, "X", "x.ttf"))
    End Sub

    <Fact>
    Public Sub UneReponseNonArreteLInstallationEtLaSuppression()
        Dim messages As New MessagesRetenus()
        UserMessage.Initialize(messages, messages, messages, messages, messages)
        ' A real temporary file gets InstallFont past its file check and on to the Yes/No
        ' question.
        Dim fichier As String = IO.Path.GetTempFileName()
        Dim installee As String = WindowsFont.InstalledFonts(0)

        WindowsFont.InstallFont("Police absente", "Police absente (TrueType)", fichier)
        WindowsFont.RemoveFont(installee, installee & " (TrueType)", "x.ttf")
        IO.File.Delete(fichier)

        Assert.Equal(2, messages.Recus.Count)
        Assert.All(messages.Recus, Sub(q) Assert.Equal(MessageQuestionType.YesNo, q.QuestionType))
        Assert.EndsWith("Do you want to install the font ""Police absente"" on this computer?", messages.Recus(0).Message)
        Assert.Equal("Do you want to uninstall """ & installee & """?", messages.Recus(1).Message)
        ' After the two No answers, no Font.bat is left in the working folder and the installed
        ' font is still found.
        Assert.False(IO.File.Exists("Font.bat"))
        Assert.True(WindowsFont.CheckFont(installee))
    End Sub

End Class
