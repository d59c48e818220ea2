namespace GallaTor.Extensions {
    using System;
    
    
    /// <summary>
    ///   Une classe de ressource fortement typée destinée, entre autres, à la recherche de chaînes localisées.
    /// </summary>
    // Cette classe a été générée automatiquement par la classe StronglyTypedResourceBuilder
    // à l'aide d'un outil, tel que ResGen ou Visual Studio.
    // Pour ajouter ou supprimer un membre, modifiez votre fichier .ResX, puis réexécutez ResGen
    // avec l'option /str ou régénérez votre projet VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class CB_Extensions {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal CB_Extensions() {
        }
        
        /// <summary>
        ///   Retourne l'instance de ResourceManager, mise en cache par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.Extensions.CB_Extensions", typeof(CB_Extensions).Assembly);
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
        ///   Recherche une chaîne localisée semblable à Illegal character in pattern\r\nIt must be like 0U|(1L|2O)-3L{2,5}|A{5}|at5 {3}|(2N)0N:5N:0O.
        /// </summary>
        internal static string Convert_PatternContainsIllegalCharacters {
            get {
                return ResourceManager.GetString("Convert_PatternContainsIllegalCharacters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à The pattern should not be empty.
        /// </summary>
        internal static string Convert_PatternIsEmpty {
            get {
                return ResourceManager.GetString("Convert_PatternIsEmpty", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Erreur en instanciant un objet du type {0}.
        /// </summary>
        internal static string CreateInstance_TypeLoadException {
            get {
                return ResourceManager.GetString("CreateInstance_TypeLoadException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à {1} ligne {0} -&gt; {2}.
        /// </summary>
        internal static string GetErrorLocation_Message {
            get {
                return ResourceManager.GetString("GetErrorLocation_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Non trouvé.
        /// </summary>
        internal static string GetErrorLocation_UnknownMessage {
            get {
                return ResourceManager.GetString("GetErrorLocation_UnknownMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Fichier {0} non trouvé dans l&apos;assembly {1}.
        /// </summary>
        internal static string GiveRessourceFile_FileNotFoundException {
            get {
                return ResourceManager.GetString("GiveRessourceFile_FileNotFoundException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le paramètre valueside doit valoir &apos;Left&apos; ou &apos;Right&apos;.
        /// </summary>
        internal static string LeftRight_ArgumentException {
            get {
                return ResourceManager.GetString("LeftRight_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible de convertir le type {0} en dynamic pour la propriété {1} (valeur {2}).
        /// </summary>
        internal static string ObjectExtension_FromDynamicType_InvalidOperation {
            get {
                return ResourceManager.GetString("ObjectExtension_FromDynamicType_InvalidOperation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible de convertir le nombre {0} en chiffres romains, nombre trop grand..
        /// </summary>
        internal static string ToChiffresRomains_OverflowException {
            get {
                return ResourceManager.GetString("ToChiffresRomains_OverflowException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible de convertir le type de la propriété {0} (valeur {1}) en DateTime..
        /// </summary>
        internal static string ToDateTime_InvalidCastException {
            get {
                return ResourceManager.GetString("ToDateTime_InvalidCastException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le paramètre &apos;d&apos; ne peut pas être égal à 0. code INSEE = 1 chiffre et code postal = 2 chiffres.
        /// </summary>
        internal static string ToDepartementString_InvalidOperationException {
            get {
                return ResourceManager.GetString("ToDepartementString_InvalidOperationException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à {0} j {1} h {2} m {3} s.
        /// </summary>
        internal static string ToDurationString_DaysSchema {
            get {
                return ResourceManager.GetString("ToDurationString_DaysSchema", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à {0} h {1} m {2} s.
        /// </summary>
        internal static string ToDurationString_HoursSchema {
            get {
                return ResourceManager.GetString("ToDurationString_HoursSchema", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible de convertir le type de la propriété {0} (valeur {1}) en entier..
        /// </summary>
        internal static string ToInt_InvalidCastException {
            get {
                return ResourceManager.GetString("ToInt_InvalidCastException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le diviseur ne peut pas valoir 0..
        /// </summary>
        internal static string ToModulo_OverflowException {
            get {
                return ResourceManager.GetString("ToModulo_OverflowException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Échec de la suppression des zéros insignifiants du décimal {0} par la chaine {1}.
        /// </summary>
        internal static string TrimUnnecessaryZeros_InvalidOprerationException {
            get {
                return ResourceManager.GetString("TrimUnnecessaryZeros_InvalidOprerationException", resourceCulture);
            }
        }
    }
}
