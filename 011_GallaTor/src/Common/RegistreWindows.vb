Namespace GallaTor.Common
    ''' <summary>
    ''' Gestion de la base de registre Windows
    ''' </summary>
    Public Class RegistreWindows
        ''' <summary>
        ''' Holds the company and application joined as "Societe\App", relative to
        ''' Software\GallaTor; it is set once in the constructor.
        ''' </summary>
        Private ReadOnly _AppRegName As String

        ''' <summary>
        ''' Only DeleteSection uses this constant. The other methods spell the same root inside a
        ''' full HKEY_CURRENT_USER path, so a change of root must be made in both places, or
        ''' DeleteSection stops matching the keys they write.
        ''' </summary>
        Private Const CBLib_REG_ROOT As String = "Software\GallaTor\"
        ''' <summary>
        ''' Constructeur d'accès aux clés de registre
        ''' </summary>
        ''' <param name="sAppSocieteName">Société : correspond au dossier racine Software</param>
        ''' <param name="sAppRegName">Application : correspond au dossier sous la société</param>
        Public Sub New(ByVal sAppSocieteName As String, ByVal sAppRegName As String)
            MyBase.New()

            ' Example: ("Societe", "App") gives "Societe\App", and PutOption then writes under
            ' HKEY_CURRENT_USER\Software\GallaTor\Societe\App\Options. A backslash inside either
            ' name adds a path level.
            _AppRegName = sAppSocieteName & "\" & sAppRegName
        End Sub


        ''' <summary>
        ''' Ecriture dans le registre
        ''' </summary>
        ''' <param name="sCodeOption">Nom de la clé de registre</param>
        ''' <param name="sValeurOption">Valeur de la clé de registre</param>
        ''' <param name="eTypeValeur">Type de données à conserver dans le regsitre</param>
        Public Function PutOption(ByVal sCodeOption As String, ByVal sValeurOption As String, ByVal eTypeValeur As Microsoft.Win32.RegistryValueKind) As Boolean
            ' Uses the default section "Options" under the application key, never the COMMON key.
            Return PutOption(sCodeOption, sValeurOption, eTypeValeur, "Options", False)
        End Function

        ''' <summary>
        ''' Ecriture dans le registre
        ''' </summary>
        ''' <param name="sCodeOption">Nom de la clé de registre</param>
        ''' <param name="sValeurOption">Valeur de la clé de registre</param>
        ''' <param name="eTypeValeur">Type de données à conserver dans le regsitre</param>
        ''' <param name="sSection">Sous-dossier de l'application</param>
        ''' <param name="bUseGeneralKey">True pour ne pas prendre la clé "Software\GallaTor\...App...", mais la clé "Software\GallaTor\COMMON"</param>
        Public Function PutOption(ByVal sCodeOption As String, ByVal sValeurOption As String, ByVal eTypeValeur As Microsoft.Win32.RegistryValueKind, ByVal sSection As String, ByVal bUseGeneralKey As Boolean) As Boolean

            Dim _KeyName As String
            If bUseGeneralKey Then
                ' COMMON sits beside the company folders under Software\GallaTor, so a value
                ' stored here is seen by every application that passes bUseGeneralKey.
                _KeyName = "HKEY_CURRENT_USER\Software\GallaTor\COMMON\" & sSection
            Else
                _KeyName = "HKEY_CURRENT_USER\Software\GallaTor\" & _AppRegName & "\" & sSection
            End If

            Try
                ' Registry.SetValue creates any missing key on the path. The full path must start
                ' with a root name such as HKEY_CURRENT_USER, or it throws ArgumentException.
                Call Microsoft.Win32.Registry.SetValue(_KeyName, sCodeOption, sValeurOption, eTypeValeur)
                Return True

            Catch ex As System.Security.SecurityException
                ' The listed failures give False instead of an exception; other exception types
                ' still reach the caller.
                Return False
            Catch ex As ArgumentNullException
                Return False
            Catch ex As UnauthorizedAccessException
                Return False
            Catch ex As ArgumentException
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Renvoie une valeur de clé de registre
        ''' </summary>
        ''' <param name="sCodeOption">Code de la clé de registre</param>
        ''' <param name="eTypeParDefaut">Type de données par défaut à renvoyer si la clé est manquante</param>
        Public Function GetOption(ByVal sCodeOption As String, ByVal eTypeParDefaut As RegGetDefaultType) As Object

            Return GetOption(sCodeOption, eTypeParDefaut, "Options", False)
        End Function

        ''' <summary>
        ''' Renvoie une valeur de clé de registre
        ''' </summary>
        ''' <param name="sCodeOption">Code de la clé de registre</param>
        ''' <param name="eTypeParDefaut">Type de données par défaut à renvoyer si la clé est manquante</param>
        ''' <param name="sSection">Sous-dossier de l'application</param>
        ''' <param name="bUseGeneralKey">True pour ne pas prendre la clé "Software\GallaTor\...App...", mais la clé "Software\GallaTor\COMMON"</param>
        Public Function GetOption(ByVal sCodeOption As String, ByVal eTypeParDefaut As RegGetDefaultType, ByVal sSection As String, ByVal bUseGeneralKey As Boolean) As Object

            Dim _KeyName As String
            If bUseGeneralKey Then
                _KeyName = "HKEY_CURRENT_USER\Software\GallaTor\COMMON\" & sSection
            Else
                _KeyName = "HKEY_CURRENT_USER\Software\GallaTor\" & _AppRegName & "\" & sSection
            End If

            ' Conserver en mémoire le type de données attendu (avant l'appel anormal en cas de clé inexistante)
            Dim sValeur As String
            Select Case eTypeParDefaut
                Case RegGetDefaultType.DateSZ
                    ' A default is returned only when the key exists but the value name does not.
                    ' If the section key itself is missing, Registry.GetValue returns Nothing and
                    ' this default is not used.
                    sValeur = "01/01/1900 00:00"
                Case RegGetDefaultType.Num, RegGetDefaultType.NumSZ
                    sValeur = "0"
                Case RegGetDefaultType.SZ
                    sValeur = ""
                Case RegGetDefaultType.Unknown
                    sValeur = ""
                Case Else
                    sValeur = ""
            End Select

            Try
                ' The result keeps the stored registry type, so a DWORD comes back as Integer
                ' whatever eTypeParDefaut says, and callers must convert it. Read errors below
                ' also return Nothing.
                Return Microsoft.Win32.Registry.GetValue(_KeyName, sCodeOption, sValeur)


            Catch ex As System.IO.IOException
                Return Nothing
            Catch ex As ArgumentException
                Return Nothing
            Catch ex As System.Security.SecurityException
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' La clé de Registre existe-t-else ou non
        ''' </summary>
        ''' <param name="sCodeOption">Nom de la valeur de registre</param>
        ''' <param name="sValeurIfMissing">Valeur par défaut à renvoyer si la clé est manquante</param>
        ''' <param name="eTypeValeurIfMissing">Renvoie types de données à utiliser si la clé est manquante</param>
        Public Function CheckOption(ByVal sCodeOption As String,
                ByVal sValeurIfMissing As String, ByVal eTypeValeurIfMissing As Microsoft.Win32.RegistryValueKind) As RegCheckReponse

            Return CheckOption(sCodeOption, sValeurIfMissing, eTypeValeurIfMissing, "Options", False)
        End Function

        ''' <summary>
        ''' La clé de Registre existe-t-else ou non
        ''' </summary>
        ''' <param name="sCodeOption">Nom de la valeur de registre</param>
        ''' <param name="sValeurIfMissing">Valeur par défaut à écrire si la clé est manquante</param>
        ''' <param name="eTypeValeurIfMissing">Type de données à utiliser si la clé est manquante</param>
        ''' <param name="sSection">Sous-dossier de l'application</param>
        ''' <param name="bUseGeneralKey">True pour ne pas prendre la clé "Software\GallaTor\...App...", mais la clé "Software\GallaTor\COMMON"</param>
        Public Function CheckOption(ByVal sCodeOption As String,
                ByVal sValeurIfMissing As String, ByVal eTypeValeurIfMissing As Microsoft.Win32.RegistryValueKind,
                ByVal sSection As String, ByVal bUseGeneralKey As Boolean) As RegCheckReponse

            Dim _KeyName As String
            If bUseGeneralKey Then
                _KeyName = "HKEY_CURRENT_USER\Software\GallaTor\COMMON\" & sSection
            Else
                _KeyName = "HKEY_CURRENT_USER\Software\GallaTor\" & _AppRegName & "\" & sSection
            End If

            Dim oValeurEcrite As Object
            Try
                ' Read errors are folded into Nothing, so the code below treats them like a
                ' missing value and tries to write the default.
                oValeurEcrite = Microsoft.Win32.Registry.GetValue(_KeyName, sCodeOption, Nothing)
            Catch ex As System.IO.IOException
                oValeurEcrite = Nothing
            Catch ex As ArgumentException
                oValeurEcrite = Nothing
            Catch ex As System.Security.SecurityException
                oValeurEcrite = Nothing
            End Try


            If oValeurEcrite Is Nothing Then

                ' Créer la clé manquante
                Try
                    ' SetValue also creates the section key when it is absent. Added means this
                    ' write succeeded, not that the value was verified afterwards.
                    Call Microsoft.Win32.Registry.SetValue(_KeyName, sCodeOption, sValeurIfMissing, eTypeValeurIfMissing)
                    Return RegCheckReponse.Added

                Catch ex As System.Security.SecurityException
                    Return RegCheckReponse.Erreur
                Catch ex As ArgumentNullException
                    Return RegCheckReponse.Erreur
                Catch ex As UnauthorizedAccessException
                    Return RegCheckReponse.Erreur
                Catch ex As ArgumentException
                    Return RegCheckReponse.Erreur
                End Try


            Else
                ' Ok
                Return RegCheckReponse.Ok

            End If

        End Function

        ''' <summary>
        ''' Supprime une section complète
        ''' </summary>
        ''' <param name="sSection">Sous-dossier de l'application</param>
        Public Function DeleteSection(ByVal sSection As String) As Boolean
            Return DeleteSection(sSection, False)
        End Function

        ''' <summary>
        ''' Supprime une section complète
        ''' </summary>
        ''' <param name="sSection">Sous-dossier de l'application</param>
        ''' <param name="bUseGeneralKey">True pour ne pas prendre la clé "Software\GallaTor\...App...", mais la clé "Software\GallaTor\COMMON"</param>
        Public Function DeleteSection(ByVal sSection As String, ByVal bUseGeneralKey As Boolean) As Boolean

            Dim bReponse As Boolean = True
            Dim rParentKey As Microsoft.Win32.RegistryKey = Nothing
            Dim sParentPath As String

            If bUseGeneralKey Then
                sParentPath = "Software\GallaTor\COMMON"
            Else
                sParentPath = CBLib_REG_ROOT & _AppRegName
            End If
            Try
                ' The key is opened writable because DeleteSubKeyTree needs write access on the
                ' parent. A missing application or COMMON key gives False without throwing.
                rParentKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sParentPath, True)
                If rParentKey Is Nothing Then
                    bReponse = False
                Else
                    ' This removes the section with all its subkeys and values. A section that
                    ' does not exist raises ArgumentException, which is turned into False below.
                    rParentKey.DeleteSubKeyTree(sSection)
                End If

            Catch ex As System.Security.SecurityException
                ' The user does not have Read permission on key 
                ' (deprecated; no longer thrown). 
                bReponse = False

            Catch ex As ArgumentNullException
                ' subkey is Nothing. 
                bReponse = False

            Catch ex As ObjectDisposedException
                ' The RegistryKey being accessed is closed (closed keys 
                ' cannot be accessed). 
                ' -or- 
                ' This RegistryKey represents a key that has been deleted. 
                bReponse = False

            Catch ex As ArgumentException
                ' subkey does not specify a valid registry key.
                bReponse = False

            Finally
                If rParentKey IsNot Nothing Then
                    ' Closing here releases the handle on every path, including after a caught
                    ' exception.
                    rParentKey.Close()
                End If
            End Try

            Return bReponse
        End Function


        ''' <summary>
        ''' Check if subkey exists
        ''' </summary>
        ''' <param name="regHive">Registry Hive to connect to</param>
        ''' <param name="regKeyName">Registry Key to check e.g \\SOFTWARE\\Microsoft\\SMS</param>
        ''' <param name="subKeyName">Sub Key to check</param>
        ''' <remarks>
        ''' http://www.codeproject.com/Articles/13699/CRegistry-a-class-for-VBers-and-C-ers-who-hate-th
        ''' </remarks>
        Public Shared Function CheckExistsSubKey(ByVal regHive As Microsoft.Win32.RegistryHive, ByVal regKeyName As String, ByVal subKeyName As String) As Boolean

            ' OpenBaseKey opens the hive of the local machine.
            ' Using disposes both keys even on the early returns.
            Using registryKeyHive As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(regHive, Microsoft.Win32.RegistryView.Default)

                If registryKeyHive Is Nothing Then
                    Return False
                End If

                ' The key is opened read-only, and regKeyName is taken relative to the hive.
                Using registryKey As Microsoft.Win32.RegistryKey = registryKeyHive.OpenSubKey(regKeyName)

                    If registryKey Is Nothing Then
                        Return False
                    End If

                    ' If you just are looking for the keys you 
                    ' can use registryKey.GetSubKeyNames()...
                    ' alternatively check for any (sub)values using 
                    '    - registryKey.GetValueNames()
                    ' alternatively check for a specific value using
                    '    registryKey.GetValueKind(valueName) (which will cause an exception if the value does not exist)

                    ' Check for a registry SUBKEY match (registry names ignore case)
                    For Each n As String In registryKey.GetSubKeyNames()
                        ' Only the direct children of regKeyName are searched, and GetSubKeyNames
                        ' returns bare names, so subKeyName must be a single name without a path.
                        If String.Equals(n, subKeyName, StringComparison.OrdinalIgnoreCase) Then
                            Return True
                        End If
                    Next

                End Using
            End Using

            Return False
        End Function

        ''' <summary>
        ''' Retrieve the value of a value
        ''' </summary>
        ''' <param name="regHive">Registry Hive to connect to</param>
        ''' <param name="regKeyName">Registry Key to check e.g \\SOFTWARE\\Microsoft\\SMS</param>
        ''' <param name="valueName">Value to get</param>
        ''' <returns>Returns the value of the value or nothing if value doesn't exist</returns>
        Public Shared Function RegistryGetValue(ByVal regHive As Microsoft.Win32.RegistryHive, ByVal regKeyName As String, ByVal valueName As String) As Object

            Using registryKeyHive As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(regHive, Microsoft.Win32.RegistryView.Default)

                If registryKeyHive Is Nothing Then
                    Return Nothing
                End If

                Using registryKey As Microsoft.Win32.RegistryKey = registryKeyHive.OpenSubKey(regKeyName)

                    If registryKey Is Nothing Then
                        Return Nothing
                    End If

                    ' Returns Nothing when the value is absent. A value holding an empty string
                    ' comes back as an empty string, not Nothing.
                    Return registryKey.GetValue(valueName)

                End Using
            End Using

        End Function

        ''' <summary>
        ''' Check if value exists
        ''' </summary>
        ''' <param name="regHive">Registry Hive to connect to</param>
        ''' <param name="regKeyName">Registry Key to check e.g \\SOFTWARE\\Microsoft\\SMS</param>
        ''' <param name="valueName">Value to check</param>
        ''' <returns>Returns true if value exists and false if it doesn't</returns>
        ''' <remarks>
        ''' http://www.codeproject.com/Articles/13699/CRegistry-a-class-for-VBers-and-C-ers-who-hate-th
        ''' </remarks>
        Public Shared Function RegistryValueExists(ByVal regHive As Microsoft.Win32.RegistryHive, ByVal regKeyName As String, ByVal valueName As String) As Boolean

            Dim o As Object = RegistryGetValue(regHive, regKeyName, valueName)
            ' A value that exists but holds an empty string still counts as present.
            Return (o IsNot Nothing)

        End Function

        ''' <summary>
        ''' Check if value is as expected
        ''' </summary>
        ''' <param name="regHive">Registry Hive to connect to</param>
        ''' <param name="regKeyName">Registry Key to check e.g \\SOFTWARE\\Microsoft\\SMS</param>
        ''' <param name="valueName">Value to get</param>
        ''' <param name="expectedValue">expected value</param>
        ''' <returns>Returns true if value equals expected value, and false otherwise</returns>
        ''' <remarks>
        ''' http://www.codeproject.com/Articles/13699/CRegistry-a-class-for-VBers-and-C-ers-who-hate-th
        ''' </remarks>
        Public Shared Function RegistryCheckValue(ByVal regHive As Microsoft.Win32.RegistryHive, ByVal regKeyName As String, ByVal valueName As String, ByVal expectedValue As Object) As Boolean

            ' The read happens before the null check, and a Nothing expected value always gives
            ' False, so this method cannot test for absence; use RegistryValueExists for that.
            Dim o As Object = RegistryGetValue(regHive, regKeyName, valueName)

            ' Protect against null
            If expectedValue Is Nothing Then
                Return False
            End If

            If o Is Nothing Then
                Return False
            End If

            ' Use ToString() so that we can compare e.G. REG_DWORD 1 = "1" = True
            Dim b As Boolean = (o.ToString() = expectedValue.ToString())
            Return b

        End Function

    End Class

End Namespace
