namespace GallaTor.UI.Core
{
    /// <summary>
    ///   Localized strings
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class CB_UI_Core {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal CB_UI_Core() {
        }
        
        /// <summary>
        ///   Retourne le ResourceManager, qui met en cache l'instance utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.GallaTor.UI.Core.CB_UI_Core", typeof(CB_UI_Core).Assembly);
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
        ///   Recherche une chaîne localisée semblable à Il n&apos;y a pas d&apos;information à publiposter..
        /// </summary>
        internal static string BasePublipostageUIWorker_Publipostage_NoMasseData_Message {
            get {
                return ResourceManager.GetString("BasePublipostageUIWorker_Publipostage_NoMasseData_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Aucune information.
        /// </summary>
        internal static string BasePublipostageUIWorker_Publipostage_NoMasseData_Titel {
            get {
                return ResourceManager.GetString("BasePublipostageUIWorker_Publipostage_NoMasseData_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Il n&apos;y a pas d&apos;information à publiposter..
        /// </summary>
        internal static string BasePublipostageUIWorker_Publipostage_NoRelanceData_Message {
            get {
                return ResourceManager.GetString("BasePublipostageUIWorker_Publipostage_NoRelanceData_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Aucune information.
        /// </summary>
        internal static string BasePublipostageUIWorker_Publipostage_NoRelanceData_Titel {
            get {
                return ResourceManager.GetString("BasePublipostageUIWorker_Publipostage_NoRelanceData_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Il n&apos;y a pas d&apos;information à publiposter..
        /// </summary>
        internal static string BasePublipostageUIWorker_Publipostage_NoReponseData_Message {
            get {
                return ResourceManager.GetString("BasePublipostageUIWorker_Publipostage_NoReponseData_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Aucune information.
        /// </summary>
        internal static string BasePublipostageUIWorker_Publipostage_NoReponseData_Titel {
            get {
                return ResourceManager.GetString("BasePublipostageUIWorker_Publipostage_NoReponseData_Titel", resourceCulture);
            }
        }
    }
}
