namespace GallaTor.Common {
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
    internal class CB_Common {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal CB_Common() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.Common.CB_Common", typeof(CB_Common).Assembly);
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
        ///   Recherche une chaîne localisée semblable à IMachineInfo est absent du panel Log
        /// </summary>
        internal static string BaseLogWriter_InitNewLogFile_IMachineInfoMissing {
            get {
                return ResourceManager.GetString("BaseLogWriter_InitNewLogFile_IMachineInfoMissing", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à IProgramInfo est absent du panel Log
        /// </summary>
        internal static string BaseLogWriter_InitNewLogFile_IProgramInfoMissing {
            get {
                return ResourceManager.GetString("BaseLogWriter_InitNewLogFile_IProgramInfoMissing", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à IDateTime est absent du panel Log
        /// </summary>
        internal static string BaseLogWriter_Logger_IDateTimeMissing {
            get {
                return ResourceManager.GetString("BaseLogWriter_Logger_IDateTimeMissing", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Log mode is invalid
        /// </summary>
        internal static string BaseLogWriter_Logger_InvalidLogMode {
            get {
                return ResourceManager.GetString("BaseLogWriter_Logger_InvalidLogMode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à 'Cle' doit faire 2 char de long
        /// </summary>
        internal static string FinanceHelper_ControlRibData_BadCle {
            get {
                return ResourceManager.GetString("FinanceHelper_ControlRibData_BadCle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à 'NumBanque' doit faire 5 char de long
        /// </summary>
        internal static string FinanceHelper_ControlRibData_BadNumBanque {
            get {
                return ResourceManager.GetString("FinanceHelper_ControlRibData_BadNumBanque", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à 'NumCompte' doit faire 11 char de long
        /// </summary>
        internal static string FinanceHelper_ControlRibData_BadNumCompte {
            get {
                return ResourceManager.GetString("FinanceHelper_ControlRibData_BadNumCompte", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à 'NumGuichet' doit faire 5 char de long
        /// </summary>
        internal static string FinanceHelper_ControlRibData_BadNumGuichet {
            get {
                return ResourceManager.GetString("FinanceHelper_ControlRibData_BadNumGuichet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Code barres null
        ///[{0}]  caractère {1} non supporté par le type B.
        /// </summary>
        internal static string InvalidCodeBarreStringException_Message {
            get {
                return ResourceManager.GetString("InvalidCodeBarreStringException_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Invalid rib
        ///[{0}] [{1}] [{2}] [{3}]
        ///Raison : {4}.
        /// </summary>
        internal static string InvalidRibException_Message {
            get {
                return ResourceManager.GetString("InvalidRibException_Message", resourceCulture);
            }
        }
    }
}
