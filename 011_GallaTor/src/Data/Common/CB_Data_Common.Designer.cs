namespace GallaTor.Data.Common {
    /// <summary>
    ///   Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    /// </summary>
    // Cette classe a été générée automatiquement par la classe StronglyTypedResourceBuilder
    // à l'aide d'un outil, tel que ResGen ou Visual Studio.
    // Pour ajouter ou supprimer un membre, modifiez votre fichier .ResX, puis réexécutez ResGen
    // avec l'option /str ou regénérez votre projet VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class CB_Data_Common {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal CB_Data_Common() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.Data.Common.CB_Data_Common", typeof(CB_Data_Common).Assembly);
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
        ///   Recherche une chaîne localisée semblable à La première ligne du fichier ne doit pas être vide.
        /// </summary>
        internal static string TextToDataSet_Convert_InvalidOperation_FirstLineEmpty {
            get {
                return ResourceManager.GetString("TextToDataSet_Convert_InvalidOperation_FirstLineEmpty", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à La table n&apos;a pas pu être créée.
        /// </summary>
        internal static string TextToDataSet_Convert_InvalidOperation_TableNotCreated {
            get {
                return ResourceManager.GetString("TextToDataSet_Convert_InvalidOperation_TableNotCreated", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à La tentative de connection à &apos;{0}&apos; n&apos;a pas fonctionné ({1}).
        /// </summary>
        internal static string XmlWorker_CheckConnection_Failed {
            get {
                return ResourceManager.GetString("XmlWorker_CheckConnection_Failed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à La tentative de connection à &apos;{0}&apos; a fonctionné.
        /// </summary>
        internal static string XmlWorker_CheckConnection_Succeed {
            get {
                return ResourceManager.GetString("XmlWorker_CheckConnection_Succeed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Valider la connection.
        /// </summary>
        internal static string XmlWorker_CheckConnection_Titel {
            get {
                return ResourceManager.GetString("XmlWorker_CheckConnection_Titel", resourceCulture);
            }
        }
    }
}
