namespace GallaTor.Winforms.Krypton.Forms {
    /// <summary>
    ///   Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    /// </summary>
    // Cette classe a été générée automatiquement par la classe StronglyTypedResourceBuilder
    // à l'aide d'un outil, tel que ResGen ou Visual Studio.
    // Pour ajouter ou supprimer un membre, modifiez votre fichier .ResX, puis réexécutez ResGen
    // avec l'option /str ou régénérez votre projet VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class WelveLor_Forms {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal WelveLor_Forms() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.Winforms.Krypton.Forms.WelveLor_Forms", typeof(WelveLor_Forms).Assembly);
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
        ///   Recherche une ressource localisée de type System.Drawing.Icon.
        /// </summary>
        internal static global::System.Drawing.Icon Ajout {
            get {
                object obj = ResourceManager.GetObject("Ajout", resourceCulture);
                return ((global::System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à ....
        /// </summary>
        internal static string BaseForm_Banner_Default_Text {
            get {
                return ResourceManager.GetString("BaseForm_Banner_Default_Text", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Veuillez patienter.
        /// </summary>
        internal static string BaseForm_Banner_Default_Title {
            get {
                return ResourceManager.GetString("BaseForm_Banner_Default_Title", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Patientez...
        /// </summary>
        internal static string BaseForm_Status_FormName {
            get {
                return ResourceManager.GetString("BaseForm_Status_FormName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Aucune imprimante n'a été trouvée sur cet ordinateur.
        /// L&apos;édition est interrompue.
        ///.
        /// </summary>
        internal static string BasePrintEtat_Form_Load_NoPrinter_Message {
            get {
                return ResourceManager.GetString("BasePrintEtat_Form_Load_NoPrinter_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Aucune imprimante trouvée.
        /// </summary>
        internal static string BasePrintEtat_Form_Load_NoPrinter_Title {
            get {
                return ResourceManager.GetString("BasePrintEtat_Form_Load_NoPrinter_Title", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Icon.
        /// </summary>
        internal static global::System.Drawing.Icon Cadenas {
            get {
                object obj = ResourceManager.GetObject("Cadenas", resourceCulture);
                return ((global::System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Bitmap.
        /// </summary>
        internal static global::System.Drawing.Bitmap Cancel {
            get {
                object obj = ResourceManager.GetObject("Cancel", resourceCulture);
                return ((global::System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Aucune imprimante n'a été trouvée sur cet ordinateur.
        /// L&apos;édition est interrompue.
        ///.
        /// </summary>
        internal static string ChoosePrinterDialog_Form_Load_NoPrinter_Message {
            get {
                return ResourceManager.GetString("ChoosePrinterDialog_Form_Load_NoPrinter_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Aucune imprimante trouvée.
        /// </summary>
        internal static string ChoosePrinterDialog_Form_Load_NoPrinter_Title {
            get {
                return ResourceManager.GetString("ChoosePrinterDialog_Form_Load_NoPrinter_Title", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Icon.
        /// </summary>
        internal static global::System.Drawing.Icon CroixRouge {
            get {
                object obj = ResourceManager.GetObject("CroixRouge", resourceCulture);
                return ((global::System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Icon.
        /// </summary>
        internal static global::System.Drawing.Icon DangerJaune {
            get {
                object obj = ResourceManager.GetObject("DangerJaune", resourceCulture);
                return ((global::System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Icon.
        /// </summary>
        internal static global::System.Drawing.Icon DangerRouge {
            get {
                object obj = ResourceManager.GetObject("DangerRouge", resourceCulture);
                return ((global::System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Icon.
        /// </summary>
        internal static global::System.Drawing.Icon Disquette {
            get {
                object obj = ResourceManager.GetObject("Disquette", resourceCulture);
                return ((global::System.Drawing.Icon)(obj));
            }
        }

        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Bitmap.
        /// </summary>
        internal static global::System.Drawing.Bitmap FileBroken {
            get {
                object obj = ResourceManager.GetObject("FileBroken", resourceCulture);
                return ((global::System.Drawing.Bitmap)(obj));
            }
        }

        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Icon.
        /// </summary>
        internal static global::System.Drawing.Icon Import {
            get {
                object obj = ResourceManager.GetObject("Import", resourceCulture);
                return ((global::System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Icon.
        /// </summary>
        internal static global::System.Drawing.Icon Imprime {
            get {
                object obj = ResourceManager.GetObject("Imprime", resourceCulture);
                return ((global::System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Icon.
        /// </summary>
        internal static global::System.Drawing.Icon Information {
            get {
                object obj = ResourceManager.GetObject("Information", resourceCulture);
                return ((global::System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Icon.
        /// </summary>
        internal static global::System.Drawing.Icon Loupe {
            get {
                object obj = ResourceManager.GetObject("Loupe", resourceCulture);
                return ((global::System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Bitmap.
        /// </summary>
        internal static global::System.Drawing.Bitmap Ok {
            get {
                object obj = ResourceManager.GetObject("Ok", resourceCulture);
                return ((global::System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Icon.
        /// </summary>
        internal static global::System.Drawing.Icon Ouvrir {
            get {
                object obj = ResourceManager.GetObject("Ouvrir", resourceCulture);
                return ((global::System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Icon.
        /// </summary>
        internal static global::System.Drawing.Icon Processing {
            get {
                object obj = ResourceManager.GetObject("Processing", resourceCulture);
                return ((global::System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée de type System.Drawing.Icon.
        /// </summary>
        internal static global::System.Drawing.Icon Sablier {
            get {
                object obj = ResourceManager.GetObject("Sablier", resourceCulture);
                return ((global::System.Drawing.Icon)(obj));
            }
        }
    }
}
