' Installs and removes a font on the machine by writing a temporary batch file of copy, del and
' reg commands, then running it elevated. The commands target the system Fonts folder and the HKLM
' Fonts registry key. InstalledFonts holds a lazily built cache of family names, which both
' operations check through CheckFont before acting and update only after the result is confirmed.
' Each operation follows the same order: validate arguments, consult the cache, ask the user,
' write Font.bat, run it with runas, delete it, then re-read the folder and registry to report
' success or failure.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.IO
Imports GallaTor.Extensions
Imports System.Drawing.Text
Imports System.Collections.Specialized
Imports System.Drawing
Imports GallaTor.Common

Namespace GallaTor.Common
Public NotInheritable Class WindowsFont
#Region "Declare"
    ''' <summary>
    ''' Opened read-only to test whether a font value exists; the reg commands written to the batch
    ''' repeat this same path literally.
    ''' </summary>
    Private Const FONT_REG_KEY As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Fonts"
    ''' <summary>
    ''' Filled on the first read of InstalledFonts and afterwards changed only by the Add and Remove
    ''' calls in this class, so fonts changed by other means are not reflected.
    ''' </summary>
    Private Shared _InstalledFonts As StringCollection

#End Region
#Region "Accesseur"
    ''' <summary>
    ''' Private constructor, since every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub
    Public Shared ReadOnly Property InstalledFonts As StringCollection
        Get
            ' The system enumeration runs once; later calls return the same collection, including
            ' any entries added or removed since.
            If _InstalledFonts Is Nothing Then
                _InstalledFonts = New StringCollection()
                Using fonts As InstalledFontCollection = New InstalledFontCollection
                    For Each familly As FontFamily In fonts.Families
                        _InstalledFonts.Add(familly.Name)
                    Next familly
                End Using
            End If
            Return _InstalledFonts
        End Get
    End Property
#End Region
#Region "Méthodes"

    ''' <summary>
    ''' True when any cached family name equals the given name. Reading InstalledFonts here fills
    ''' the cache if needed. An empty or unknown name returns False.
    ''' </summary>
    Public Shared Function CheckFont(ByVal fontFamilyName As String) As Boolean
        Dim result As IEnumerable(Of Object) = _
                From fo In InstalledFonts _
                        Where fo.ToString = fontFamilyName
        Return result.Count <> 0
    End Function
    ''' <summary>
    ''' Returns the stored entry rather than the argument, or String.Empty when nothing matches, so
    ''' RemoveFont can remove the exact string held in the collection.
    ''' </summary>
    Private Shared Function GetFont(ByVal fontFamilyName As String) As String
        Dim result As IEnumerable(Of Object) = _
                From fo In InstalledFonts _
                        Where fo.ToString = fontFamilyName
        Dim value As Object = result.FirstOrDefault
        Return If(value Is Nothing, String.Empty, value.ToString)

    End Function

    ''' <summary>
    ''' Ajoute une police a la liste des polices du poste.
    ''' </summary>
    ''' <param name="fontFamilyName">Nom de la police.</param>
    ''' <param name="fontDisplayName">Nom technique de la police dans la base de regitre.</param>
    ''' <param name="fontFileName">Nom du fichier mettant a disposition la police (obligatoirement située dans le repertoire du programme).</param>
    Public Shared Sub InstallFont(ByVal fontFamilyName As String, ByVal fontDisplayName As String, ByVal fontFileName As String)
        If fontFamilyName Is Nothing Then
            Throw New System.ArgumentNullException("fontFamilyName")
        End If
        If fontDisplayName Is Nothing Then
            Throw New System.ArgumentNullException("fontDisplayName")
        End If
        If fontFileName Is Nothing Then
            Throw New System.ArgumentNullException("fontFileName")
        End If
        ' A family already in the cache ends the call silently, with no prompt and no batch.
        If CheckFont(fontFamilyName) Then
            Return
        End If
        ' A relative name resolves against the current working directory.
        Dim fontFile As New FileInfo(fontFileName)
        If Not fontFile.Exists Then
            UI.Core.UserMessage.MessageCritical(My.Resources.GallaTor_Common.WindowsFont_InstallFont_FileNotFound_Titel, My.Resources.GallaTor_Common.WindowsFont_InstallFont_FileNotFound_Message, fontFileName)
            Return
        End If
        ' Declining the prompt returns before any file is written.
        If UI.Core.UserMessage.MessageQuestion(UI.Core.MessageQuestionType.YesNo, My.Resources.GallaTor_Common.WindowsFont_InstallFont_Titel, My.Resources.GallaTor_Common.WindowsFont_InstallFont_Message, fontFamilyName) = UI.Core.UserMessageResponse.No Then Return
        ' The batch lives in the current directory. Any leftover copy is deleted first because the
        ' writer below opens in append mode and would otherwise add to old commands.
        Dim batFile As New FileInfo("Font.bat")
        If batFile.Exists Then
            File.Delete(batFile.FullName)
        End If
        ' Destination is the system Fonts folder with the source file's name. The copy command is
        ' written only when that file is absent, so an existing file there is left untouched.
        Dim copyFile As New FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts), fontFile.Name))
        Using bat As StreamWriter = New StreamWriter(batFile.FullName, True)
            If Not copyFile.Exists Then
                bat.WriteLine("copy ""{0}"" ""%WINDIR%\Fonts"" ".ToFormatInvariant(fontFile.FullName))
            End If
            Using regFont As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(FONT_REG_KEY)
                ' An existing value is deleted and re-added so that it names this file. For
                ' example, if the value already exists, two lines (reg delete, then reg add) are
                ' written; otherwise only reg add is written.
                If regFont.GetValue(fontDisplayName) Is Nothing Then
                    bat.WriteLine("reg add ""HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Fonts"" /v ""{0}"" /t REG_SZ /d ""{1}"" /f".ToFormatInvariant(fontDisplayName, fontFile.Name))
                Else
                    bat.WriteLine("reg delete ""HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Fonts"" /v ""{0}"" /f".ToFormatInvariant(fontDisplayName))
                    bat.WriteLine("reg add ""HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Fonts"" /v ""{0}"" /t REG_SZ /d ""{1}"" /f".ToFormatInvariant(fontDisplayName, fontFile.Name))
                End If
            End Using
            ' The batch must be fully written and closed before the process below starts it.
            bat.Flush()

        End Using
        Dim processF As New System.Diagnostics.ProcessStartInfo

        With processF
            ' The runas verb needs UseShellExecute set to True. It raises the elevation prompt,
            ' while the console window stays hidden.
            .UseShellExecute = True
            .WindowStyle = ProcessWindowStyle.Hidden
            .Verb = "runas"
            .FileName = batFile.FullName
        End With
        Using process As New System.Diagnostics.Process
            With process
                .StartInfo = processF
                Try
                    ' WaitForExit blocks until the batch finishes, so the checks below see its
                    ' effects. Start throws Win32Exception when the elevation prompt is refused.
                    .Start()
                    .WaitForExit()
                Catch ex As System.ComponentModel.Win32Exception
                    ' The batch did not run; the checks below report the failure.
                End Try
            End With
        End Using

        ' Refresh is needed because FileInfo caches Exists from its first query.
        batFile.Refresh()
        If batFile.Exists Then
            File.Delete(batFile.FullName)
        End If
        copyFile.Refresh()
        Using regFont As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(FONT_REG_KEY)
            ' Success needs both the copied file and the registry value. Only then is the family
            ' added to the cache, so a later CheckFont returns True without re-enumerating.
            If copyFile.Exists And regFont.GetValue(fontDisplayName) IsNot Nothing Then
                InstalledFonts.Add(fontFamilyName)
                UI.Core.UserMessage.MessageInformation(My.Resources.GallaTor_Common.WindowsFont_InstallFont_Titel, My.Resources.GallaTor_Common.WindowsFont_InstallFont_Success)
            Else
                UI.Core.UserMessage.MessageCritical(My.Resources.GallaTor_Common.WindowsFont_InstallFont_Failed_Titel, My.Resources.GallaTor_Common.WindowsFont_InstallFont_Failed_Message, fontDisplayName)
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Supprime une police du poste.
    ''' </summary>
    ''' <param name="fontFamilyName">Nom de la police.</param>
    ''' <param name="fontDisplayName">Nom technique de la police dans la base de regitre.</param>
    ''' <param name="fontFileName">Nom du fichier mettant a disposition la police (obligatoirement située dans le repertoire du programme).</param>
    Public Shared Sub RemoveFont(ByVal fontFamilyName As String, ByVal fontDisplayName As String, ByVal fontFileName As String)
        If fontFamilyName Is Nothing Then
            Throw New System.ArgumentNullException("fontFamilyName")
        End If
        If fontDisplayName Is Nothing Then
            Throw New System.ArgumentNullException("fontDisplayName")
        End If
        If fontFileName Is Nothing Then
            Throw New System.ArgumentNullException("fontFileName")
        End If
        ' A family missing from the cache ends the call without a prompt.
        If Not CheckFont(fontFamilyName) Then
            Return
        End If
        ' Only the file name is used, to locate the copy in the Fonts folder, so the source file
        ' need not exist.
        Dim fontFile As New FileInfo(fontFileName)
        If UI.Core.UserMessage.MessageQuestion(UI.Core.MessageQuestionType.YesNo, My.Resources.GallaTor_Common.WindowsFont_RemoveFont_Titel, My.Resources.GallaTor_Common.WindowsFont_RemoveFont_Message, fontFamilyName) = UI.Core.UserMessageResponse.No Then Return
        Dim batFile As New FileInfo("Font.bat")
        If batFile.Exists Then
            File.Delete(batFile.FullName)
        End If
        Dim copyFile As New FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts), fontFile.Name))

        Using bat As StreamWriter = New StreamWriter(batFile.FullName, True)
            ' Each command is written only if its target is present. When neither is present the
            ' batch is empty but is still run.
            If copyFile.Exists Then
                bat.WriteLine("del ""{0}"" ".ToFormatInvariant(copyFile.FullName))
            End If
            Using regFont As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(FONT_REG_KEY)
                If regFont.GetValue(fontDisplayName) IsNot Nothing Then
                    bat.WriteLine("reg delete ""HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Fonts"" /v ""{0}"" /f".ToFormatInvariant(fontDisplayName))
                End If
            End Using
            bat.Flush()
        End Using
        Dim processF As New System.Diagnostics.ProcessStartInfo

        With processF
            .UseShellExecute = True
            .WindowStyle = ProcessWindowStyle.Hidden
            .Verb = "runas"
            .FileName = batFile.FullName
        End With
        Using process As New System.Diagnostics.Process
            With process
                .StartInfo = processF
                Try
                    .Start()
                    .WaitForExit()
                Catch ex As System.ComponentModel.Win32Exception
                    ' The batch did not run; the checks below report the failure.
                End Try
            End With
        End Using

        batFile.Refresh()
        If batFile.Exists Then
            File.Delete(batFile.FullName)
        End If
        Using regFont As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(FONT_REG_KEY)
            ' Re-read after the batch, since the Exists value was cached before deletion.
            copyFile.Refresh()
            ' Success means the file is gone and the value is absent. The cache entry is then
            ' removed using the exact string returned by GetFont; an empty result leaves the cache
            ' unchanged.
            If copyFile.Exists = False And regFont.GetValue(fontDisplayName) Is Nothing Then
                Dim str As String = GetFont(fontFamilyName)
                If Not String.IsNullOrEmpty(str) Then
                    InstalledFonts.Remove(str)
                End If
                UI.Core.UserMessage.MessageInformation(My.Resources.GallaTor_Common.WindowsFont_RemoveFont_Titel, My.Resources.GallaTor_Common.WindowsFont_RemoveFont_Success)
            Else
                ' Reached when either the file or the registry value survives, including when
                ' elevation was refused and the batch never ran.
                UI.Core.UserMessage.MessageCritical(My.Resources.GallaTor_Common.WindowsFont_RemoveFont_FailedTitel, My.Resources.GallaTor_Common.WindowsFont_RemoveFont_Failed_Message, fontDisplayName)
            End If
        End Using
    End Sub
#End Region
End Class
End Namespace
