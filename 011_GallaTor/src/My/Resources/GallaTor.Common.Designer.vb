Option Strict On
Option Explicit On

Imports System


Namespace My.Resources
    
    '''<summary>
    '''  Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class GallaTor_Common
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GallaTor.GallaTor.Common", GetType(GallaTor_Common).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Remplace la propriété CurrentUICulture du thread actuel pour toutes
        '''  les recherches de ressources à l'aide de cette classe de ressource fortement typée.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Illegal character in pattern\r\nIt must be like 0U|(1L|2O)-3L{2,5}|A{5}|at5 {3}|(2N)0N:5N:0O.
        '''</summary>
        Friend Shared ReadOnly Property Convert_PatternContainsIllegalCharacters() As String
            Get
                Return ResourceManager.GetString("Convert_PatternContainsIllegalCharacters", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à The pattern should not be empty.
        '''</summary>
        Friend Shared ReadOnly Property Convert_PatternIsEmpty() As String
            Get
                Return ResourceManager.GetString("Convert_PatternIsEmpty", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Erreur en instanciant un objet du type {0}.
        '''</summary>
        Friend Shared ReadOnly Property CreateInstance_TypeLoadException() As String
            Get
                Return ResourceManager.GetString("CreateInstance_TypeLoadException", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Fichier {0} non trouvé dans l&apos;assembly {1}.
        '''</summary>
        Friend Shared ReadOnly Property GiveRessourceFile_FileNotFoundException() As String
            Get
                Return ResourceManager.GetString("GiveRessourceFile_FileNotFoundException", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Impossible de convertir le nombre {0} en chiffres romains, nombre trop grand..
        '''</summary>
        Friend Shared ReadOnly Property ToChiffresRomains_OverflowException() As String
            Get
                Return ResourceManager.GetString("ToChiffresRomains_OverflowException", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Le paramètre &apos;d&apos; ne peut pas être égal à 0. code INSEE = 1 chiffre et code postal = 2 chiffres.
        '''</summary>
        Friend Shared ReadOnly Property ToDepartementString_InvalidOperationException() As String
            Get
                Return ResourceManager.GetString("ToDepartementString_InvalidOperationException", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à {0} j {1} h {2} m {3} s.
        '''</summary>
        Friend Shared ReadOnly Property ToDurationString_DaysSchema() As String
            Get
                Return ResourceManager.GetString("ToDurationString_DaysSchema", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à {0} h {1} m {2} s.
        '''</summary>
        Friend Shared ReadOnly Property ToDurationString_HoursSchema() As String
            Get
                Return ResourceManager.GetString("ToDurationString_HoursSchema", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Le diviseur ne peut pas valoir 0..
        '''</summary>
        Friend Shared ReadOnly Property ToModulo_OverflowException() As String
            Get
                Return ResourceManager.GetString("ToModulo_OverflowException", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Échec de la suppression des zéros insignifiants du décimal {0} par la chaine {1}.
        '''</summary>
        Friend Shared ReadOnly Property TrimUnnecessaryZeros_InvalidOprerationException() As String
            Get
                Return ResourceManager.GetString("TrimUnnecessaryZeros_InvalidOprerationException", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Install failed, you have to install font manually.
        '''</summary>
        Friend Shared ReadOnly Property WindowsFont_InstallFont_Failed_Message() As String
            Get
                Return ResourceManager.GetString("WindowsFont_InstallFont_Failed_Message", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Install Failed.
        '''</summary>
        Friend Shared ReadOnly Property WindowsFont_InstallFont_Failed_Titel() As String
            Get
                Return ResourceManager.GetString("WindowsFont_InstallFont_Failed_Titel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à File not found, you have to install font manually.
        '''</summary>
        Friend Shared ReadOnly Property WindowsFont_InstallFont_FileNotFound_Message() As String
            Get
                Return ResourceManager.GetString("WindowsFont_InstallFont_FileNotFound_Message", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Missing File.
        '''</summary>
        Friend Shared ReadOnly Property WindowsFont_InstallFont_FileNotFound_Titel() As String
            Get
                Return ResourceManager.GetString("WindowsFont_InstallFont_FileNotFound_Titel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à You need to install &quot;{0}&quot; to your computer first,
        '''It is only a one-time operation. Next, you may proceed with the Installation.
        '''
        '''It takes about a minute, and does not require rebooting the computer.
        '''Do you want to install the font &quot;{0}&quot; on this computer?.
        '''</summary>
        Friend Shared ReadOnly Property WindowsFont_InstallFont_Message() As String
            Get
                Return ResourceManager.GetString("WindowsFont_InstallFont_Message", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Install successful, enjoy fonts.
        '''</summary>
        Friend Shared ReadOnly Property WindowsFont_InstallFont_Success() As String
            Get
                Return ResourceManager.GetString("WindowsFont_InstallFont_Success", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Install Success.
        '''</summary>
        Friend Shared ReadOnly Property WindowsFont_InstallFont_Titel() As String
            Get
                Return ResourceManager.GetString("WindowsFont_InstallFont_Titel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Remove Font Failed.
        '''</summary>
        Friend Shared ReadOnly Property WindowsFont_RemoveFont_FailedTitel() As String
            Get
                Return ResourceManager.GetString("WindowsFont_RemoveFont_FailedTitel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Remove Font failed, you have to remove this font manually in Control panel.
        '''</summary>
        Friend Shared ReadOnly Property WindowsFont_RemoveFont_Failed_Message() As String
            Get
                Return ResourceManager.GetString("WindowsFont_RemoveFont_Failed_Message", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Do you want to uninstall &quot;{0}&quot;?.
        '''</summary>
        Friend Shared ReadOnly Property WindowsFont_RemoveFont_Message() As String
            Get
                Return ResourceManager.GetString("WindowsFont_RemoveFont_Message", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Remove Font successful.
        '''</summary>
        Friend Shared ReadOnly Property WindowsFont_RemoveFont_Success() As String
            Get
                Return ResourceManager.GetString("WindowsFont_RemoveFont_Success", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Remove Font Success.
        '''</summary>
        Friend Shared ReadOnly Property WindowsFont_RemoveFont_Titel() As String
            Get
                Return ResourceManager.GetString("WindowsFont_RemoveFont_Titel", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
