namespace GallaTor.UI.Core {
    using System;
    
    
    /// <summary>
    ///   Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    /// </summary>
    // Cette classe a été générée automatiquement par la classe StronglyTypedResourceBuilder
    // à l'aide d'un outil, tel que ResGen ou Visual Studio.
    // Pour ajouter ou supprimer un membre, modifiez votre fichier .ResX, puis réexécutez ResGen
    // avec l'option /str ou régénérez votre projet VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class CB_UI_Core {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal CB_UI_Core() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if ((resourceMan == null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.UI.Core.CB_UI_Core", typeof(CB_UI_Core).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Remplace la propriété CurrentUICulture du thread actuel pour toutes
        ///   les recherches de ressources à l'aide de cette classe de ressource fortement typée.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à &quot;Données additionelles&quot;.
        /// </summary>
        internal static string BasePromptUser_MessageException_AdditionalData {
            get {
                return ResourceManager.GetString("BasePromptUser_MessageException_AdditionalData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;erreur : &apos;{0}&apos;.
        /// </summary>
        internal static string BasePromptUser_MessageException_InternalError {
            get {
                return ResourceManager.GetString("BasePromptUser_MessageException_InternalError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Erreur interne.
        /// </summary>
        internal static string BasePromptUser_MessageException_InternalStackTrace {
            get {
                return ResourceManager.GetString("BasePromptUser_MessageException_InternalStackTrace", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Erreur.
        /// </summary>
        internal static string BasePromptUser_MessageException_Message_Titel {
            get {
                return ResourceManager.GetString("BasePromptUser_MessageException_Message_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à StackTrace.
        /// </summary>
        internal static string BasePromptUser_MessageException_StackTrace {
            get {
                return ResourceManager.GetString("BasePromptUser_MessageException_StackTrace", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Une erreur s&apos;est produite.
        /// </summary>
        internal static string BasePromptUser_MessageException_UnknownErrorOccured {
            get {
                return ResourceManager.GetString("BasePromptUser_MessageException_UnknownErrorOccured", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Titre: &apos;{0}&apos; Message: &apos;{1}&apos;.
        /// </summary>
        internal static string BasePromptUser_OnMessage_LogMessage {
            get {
                return ResourceManager.GetString("BasePromptUser_OnMessage_LogMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Titre: &apos;{0}&apos; Message: &apos;{1}&apos;
        ///Stack: &apos;{2}&apos;.
        /// </summary>
        internal static string BasePromptUser_OnMessage_LogMessageWithStack {
            get {
                return ResourceManager.GetString("BasePromptUser_OnMessage_LogMessageWithStack", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Titre: &apos;{0}&apos;  Message: &apos;{1}&apos; Reponse: &apos;{2}&apos;.
        /// </summary>
        internal static string BasePromptUser_OnMessage_LogQuestion {
            get {
                return ResourceManager.GetString("BasePromptUser_OnMessage_LogQuestion", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Titre: &apos;{0}&apos; Message: &apos;{1}&apos; Reponse: &apos;{2}&apos;
        ///Stack: &apos;{3}&apos;.
        /// </summary>
        internal static string BasePromptUser_OnMessage_LogQuestionWithStack {
            get {
                return ResourceManager.GetString("BasePromptUser_OnMessage_LogQuestionWithStack", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à La collection contient des clés en double.
        /// </summary>
        internal static string ComboItemCollection_DuplicateKey_Exception {
            get {
                return ResourceManager.GetString("ComboItemCollection_DuplicateKey_Exception", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Peperettes ?.
        /// </summary>
        internal static string ConsolePromptUser_OnMessage_Question_AbortRetryIgnore {
            get {
                return ResourceManager.GetString("ConsolePromptUser_OnMessage_Question_AbortRetryIgnore", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Type de question demandée non géré. Vérifier argument ArgumentException.TypeQuestion.
        /// </summary>
        internal static string ConsolePromptUser_OnMessage_Question_ArgumentException {
            get {
                return ResourceManager.GetString("ConsolePromptUser_OnMessage_Question_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Ok ?.
        /// </summary>
        internal static string ConsolePromptUser_OnMessage_Question_Ok {
            get {
                return ResourceManager.GetString("ConsolePromptUser_OnMessage_Question_Ok", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Ok | Cancel ?.
        /// </summary>
        internal static string ConsolePromptUser_OnMessage_Question_OkCancel {
            get {
                return ResourceManager.GetString("ConsolePromptUser_OnMessage_Question_OkCancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Retry | Cancel ?.
        /// </summary>
        internal static string ConsolePromptUser_OnMessage_Question_RetryCancel {
            get {
                return ResourceManager.GetString("ConsolePromptUser_OnMessage_Question_RetryCancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Yes | No ?.
        /// </summary>
        internal static string ConsolePromptUser_OnMessage_Question_YesNo {
            get {
                return ResourceManager.GetString("ConsolePromptUser_OnMessage_Question_YesNo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Yes | No | Cancel ?.
        /// </summary>
        internal static string ConsolePromptUser_OnMessage_Question_YesNoCancel {
            get {
                return ResourceManager.GetString("ConsolePromptUser_OnMessage_Question_YesNoCancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Titre : {0}.
        /// </summary>
        internal static string ConsolePromptUser_OnMessage_Titel {
            get {
                return ResourceManager.GetString("ConsolePromptUser_OnMessage_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à TypeQuestion {0} non géré dans le switch.
        /// </summary>
        internal static string ConsolePromptUser_OnMessage_TypeMessage_ArgumentException {
            get {
                return ResourceManager.GetString("ConsolePromptUser_OnMessage_TypeMessage_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Un champs du meme nom (&apos;{0}&apos;) est deja dans la collection.
        /// </summary>
        internal static string DataFieldInfoCollection_Add_ArgumentException {
            get {
                return ResourceManager.GetString("DataFieldInfoCollection_Add_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à {0} : &quot;{1}&quot;. Response: &quot;{2}&quot;  Messages d&apos;origine: &quot;{3}&quot; Stack: &quot;{4}&quot;.
        /// </summary>
        internal static string UserMessageEventArgs_CtorException {
            get {
                return ResourceManager.GetString("UserMessageEventArgs_CtorException", resourceCulture);
            }
        }
    
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_MessageException_AdditionalData {
            get {
                return ResourceManager.GetString("BaseUserMessage_MessageException_AdditionalData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_MessageException_ErrorLocation {
            get {
                return ResourceManager.GetString("BaseUserMessage_MessageException_ErrorLocation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_MessageException_InternalError {
            get {
                return ResourceManager.GetString("BaseUserMessage_MessageException_InternalError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_MessageException_InternalStackTrace {
            get {
                return ResourceManager.GetString("BaseUserMessage_MessageException_InternalStackTrace", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_MessageException_Message_Titel {
            get {
                return ResourceManager.GetString("BaseUserMessage_MessageException_Message_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_MessageException_StackTrace {
            get {
                return ResourceManager.GetString("BaseUserMessage_MessageException_StackTrace", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_MessageException_UnknownErrorOccured {
            get {
                return ResourceManager.GetString("BaseUserMessage_MessageException_UnknownErrorOccured", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_OnMessage_Error_Titel {
            get {
                return ResourceManager.GetString("BaseUserMessage_OnMessage_Error_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_OnMessage_Exception_Titel {
            get {
                return ResourceManager.GetString("BaseUserMessage_OnMessage_Exception_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_OnMessage_Info_Titel {
            get {
                return ResourceManager.GetString("BaseUserMessage_OnMessage_Info_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_OnMessage_Message_Titel {
            get {
                return ResourceManager.GetString("BaseUserMessage_OnMessage_Message_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_OnMessage_Question_Titel {
            get {
                return ResourceManager.GetString("BaseUserMessage_OnMessage_Question_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_OnMessage_Response_Result {
            get {
                return ResourceManager.GetString("BaseUserMessage_OnMessage_Response_Result", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_OnMessage_Stack_Message {
            get {
                return ResourceManager.GetString("BaseUserMessage_OnMessage_Stack_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUserMessage_OnMessage_Warning_Titel {
            get {
                return ResourceManager.GetString("BaseUserMessage_OnMessage_Warning_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string ConsoleMessage_OnMessage_Question_AbortRetryIgnore {
            get {
                return ResourceManager.GetString("ConsoleMessage_OnMessage_Question_AbortRetryIgnore", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string ConsoleMessage_OnMessage_Question_ArgumentException {
            get {
                return ResourceManager.GetString("ConsoleMessage_OnMessage_Question_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string ConsoleMessage_OnMessage_Question_Ok {
            get {
                return ResourceManager.GetString("ConsoleMessage_OnMessage_Question_Ok", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string ConsoleMessage_OnMessage_Question_OkCancel {
            get {
                return ResourceManager.GetString("ConsoleMessage_OnMessage_Question_OkCancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string ConsoleMessage_OnMessage_Question_RetryCancel {
            get {
                return ResourceManager.GetString("ConsoleMessage_OnMessage_Question_RetryCancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string ConsoleMessage_OnMessage_Question_YesNo {
            get {
                return ResourceManager.GetString("ConsoleMessage_OnMessage_Question_YesNo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string ConsoleMessage_OnMessage_Question_YesNoCancel {
            get {
                return ResourceManager.GetString("ConsoleMessage_OnMessage_Question_YesNoCancel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string ConsoleMessage_OnMessage_Titel {
            get {
                return ResourceManager.GetString("ConsoleMessage_OnMessage_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string ConsoleMessage_OnMessage_TypeMessage_ArgumentException {
            get {
                return ResourceManager.GetString("ConsoleMessage_OnMessage_TypeMessage_ArgumentException", resourceCulture);
            }
        }
    }
}
