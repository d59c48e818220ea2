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
    Friend Class GallaTor_Update
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GallaTor.GallaTor.Update", GetType(GallaTor_Update).Assembly)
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
        '''  Recherche une chaîne localisée semblable à Le fichier de configuration {0} n&apos;existe pas.
        '''</summary>
        Friend Shared ReadOnly Property Publication_LoadXmlFile_ConfigNotExists() As String
            Get
                Return ResourceManager.GetString("Publication_LoadXmlFile_ConfigNotExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Le fichier de configuration &apos;{0}&apos; n&apos;existe pas.
        '''</summary>
        Friend Shared ReadOnly Property Publication_LoadZipFile_ConfigFileNotExists() As String
            Get
                Return ResourceManager.GetString("Publication_LoadZipFile_ConfigFileNotExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Le fichier &quot;{0}&quot; n&apos;existe pas..
        '''</summary>
        Friend Shared ReadOnly Property Publication_LoadZipFile_ZipNotExists() As String
            Get
                Return ResourceManager.GetString("Publication_LoadZipFile_ZipNotExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Le fichier &quot;{0}&quot; n&apos;existe pas..
        '''</summary>
        Friend Shared ReadOnly Property Publication_SaveFilesTo_DirNotExists() As String
            Get
                Return ResourceManager.GetString("Publication_SaveFilesTo_DirNotExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Pas de répertoire &quot;Publish&quot;..
        '''</summary>
        Friend Shared ReadOnly Property Publication_SaveFilesTo_PublishDirNotExists() As String
            Get
                Return ResourceManager.GetString("Publication_SaveFilesTo_PublishDirNotExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Comp_{0}.
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_CompareConfig_LogMessage() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_CompareConfig_LogMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Config_{0}.
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_LoadConfig_LogMessage() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_LoadConfig_LogMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à ConfigMajProg_{0}.
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_LoadConfigMajProg_LogMessage() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_LoadConfigMajProg_LogMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Aucune mise à jour requise..
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_Ok() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_Ok", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Le fichier &quot;{0}&quot; n&apos;existe pas..
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_RefFileNotExists() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_RefFileNotExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Le repertoire &quot;{0}&quot; n&apos;existe pas..
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_SourceDirNotExists() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_SourceDirNotExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Check_{0}.
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_Titel_LogMessage() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_Titel_LogMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Impossible de déterminer l&apos;extension à traiter..
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_UndefiniedExtensions() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_UndefiniedExtensions", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Le nom du programme ne doit pas être vide..
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_UndefiniedProgram() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_UndefiniedProgram", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Vous devez mettre à jour l&apos;application..
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_UpdateNeeded_Forced_Message() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_UpdateNeeded_Forced_Message", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à UpdateNeeded_{0}.
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_UpdateNeeded_LogMessage() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_UpdateNeeded_LogMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Mise à jour disponible.
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_UpdateNeeded_MessageTitel() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_UpdateNeeded_MessageTitel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à Vous pouvez mettre à jour l&apos;application..
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_UpdateNeeded_Optionnal_Message() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_UpdateNeeded_Optionnal_Message", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Recherche une chaîne localisée semblable à UpdateSuccess_{0}.
        '''</summary>
        Friend Shared ReadOnly Property UpdateChecker_Check_UpdateSuccess_LogMessage() As String
            Get
                Return ResourceManager.GetString("UpdateChecker_Check_UpdateSuccess_LogMessage", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
