namespace GallaTor.Winforms.Krypton.Controls {
    /// <summary>
    ///   Une classe de ressource fortement typée destinée, entre autres, à la recherche des chaînes localisées.
    /// </summary>
    // Cette classe a été générée automatiquement par la classe StronglyTypedResourceBuilder
    // à l'aide d'un outil, tel que ResGen ou Visual Studio.
    // Pour ajouter ou supprimer un membre, modifiez votre fichier .ResX, puis réexécutez ResGen
    // avec l'option /str ou régénérez votre projet VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class WelveLor_Controls {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal WelveLor_Controls() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.Winforms.Krypton.Controls.CB.Winforms.Krypton.Controls", typeof(WelveLor_Controls).Assembly);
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
        ///   Recherche une chaîne localisée semblable à &quot;L&apos;année doit être comprise entre 100 et l&apos;année en cours.
        ///La valeur actuelle est {0}. ActualValue, &quot;AnneesDebut&quot;) {.
        /// </summary>
        internal static string AnneeSelector_FillAnnees_ArgumentOutOfRangeException {
            get {
                return ResourceManager.GetString("AnneeSelector_FillAnnees_ArgumentOutOfRangeException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;année de départ doit être comprise entre 100 et 9999.
        ///La valeur actuelle est {0}. ActualValue, &quot;AnneesDebut&quot;) {.
        /// </summary>
        internal static string AnneeSelector_FillAnnees_ArgumentOutOfRangeException_Debut {
            get {
                return ResourceManager.GetString("AnneeSelector_FillAnnees_ArgumentOutOfRangeException_Debut", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;année de début de période doit être inférieure à l&apos;année de fin de période..
        /// </summary>
        internal static string AnneeSelector_FillAnnees_ArgumentOutOfRangeException_DebutSuperieurFin {
            get {
                return ResourceManager.GetString("AnneeSelector_FillAnnees_ArgumentOutOfRangeException_DebutSuperieurFin", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;année de fin doit être comprise entre 100 et 9999.
        ///La valeur actuelle est {0}. ActualValue, &quot;AnneesFin&quot;) {.
        /// </summary>
        internal static string AnneeSelector_FillAnnees_ArgumentOutOfRangeException_Fin {
            get {
                return ResourceManager.GetString("AnneeSelector_FillAnnees_ArgumentOutOfRangeException_Fin", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à 0000/0000.
        /// </summary>
        internal static string AnneeSelector_OnPaint_SampleText {
            get {
                return ResourceManager.GetString("AnneeSelector_OnPaint_SampleText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Vers fichier Texte (Csv).
        /// </summary>
        internal static string DataGridView_CreateCommands_VersFichierTexteCsv {
            get {
                return ResourceManager.GetString("DataGridView_CreateCommands_VersFichierTexteCsv", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Exporter les données....
        /// </summary>
        internal static string DataGridView_CreateMenuContextuel_ExporterLesDonnees {
            get {
                return ResourceManager.GetString("DataGridView_CreateMenuContextuel_ExporterLesDonnees", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Exporter les données....
        /// </summary>
        internal static string DataGridView_CreateTopLeftMenu_ExporterLesDonnees {
            get {
                return ResourceManager.GetString("DataGridView_CreateTopLeftMenu_ExporterLesDonnees", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le fichier {0} a été généré..
        /// </summary>
        internal static string DataGridView_ExportFichierCsv_ExportTermine_Message {
            get {
                return ResourceManager.GetString("DataGridView_ExportFichierCsv_ExportTermine_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Exportation.
        /// </summary>
        internal static string DataGridView_ExportFichierCsv_ExportTermine_Titel {
            get {
                return ResourceManager.GetString("DataGridView_ExportFichierCsv_ExportTermine_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Non.
        /// </summary>
        internal static string DataGridView_ExportFichierCsv_Faux {
            get {
                return ResourceManager.GetString("DataGridView_ExportFichierCsv_Faux", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Souhaitez-vous ouvrir le fichier {0}?.
        /// </summary>
        internal static string DataGridView_ExportFichierCsv_InfoMessage {
            get {
                return ResourceManager.GetString("DataGridView_ExportFichierCsv_InfoMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Exportation.
        /// </summary>
        internal static string DataGridView_ExportFichierCsv_Titel {
            get {
                return ResourceManager.GetString("DataGridView_ExportFichierCsv_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Oui.
        /// </summary>
        internal static string DataGridView_ExportFichierCsv_Vrai {
            get {
                return ResourceManager.GetString("DataGridView_ExportFichierCsv_Vrai", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Données déjà associées..
        /// </summary>
        internal static string DataGridView_GenerateColumns_InvalidOperationException {
            get {
                return ResourceManager.GetString("DataGridView_GenerateColumns_InvalidOperationException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Accèder au menu....
        /// </summary>
        internal static string DataGridView_MajTopLeftHeaderCell_AccederAuMenu {
            get {
                return ResourceManager.GetString("DataGridView_MajTopLeftHeaderCell_AccederAuMenu", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Cellule détachée ou n&apos;a pas de contrôle d&apos;édition.
        /// </summary>
        internal static string DataGridViewDecimalTextBoxCell_DetachEditingControl_CellIsDetachedOrItsGridHasNoEditingControl {
            get {
                return ResourceManager.GetString("DataGridViewDecimalTextBoxCell_DetachEditingControl_CellIsDetachedOrItsGridHasNoE" +
                        "ditingControl", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Un DataGridViewTextBoxCell est requis..
        /// </summary>
        internal static string DataGridViewDecimalTextBoxColumn_CellTemplate_InvalidCastException {
            get {
                return ResourceManager.GetString("DataGridViewDecimalTextBoxColumn_CellTemplate_InvalidCastException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le DataGridView contenant n&apos;est pas configuré..
        /// </summary>
        internal static string DataGridViewDecimalTextBoxColumn_InvalidOperationException {
            get {
                return ResourceManager.GetString("DataGridViewDecimalTextBoxColumn_InvalidOperationException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Vous avez inscrit plus de nombre {0} dans la partie décimale!.
        /// </summary>
        internal static string DecimalTextBox_OnValidating_NbDecNotOver {
            get {
                return ResourceManager.GetString("DecimalTextBox_OnValidating_NbDecNotOver", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Vous ne pouvez pas choisir un nombre en dessous de {0}.
        /// </summary>
        internal static string DecimalTextBox_OnValidating_NbNotBelow {
            get {
                return ResourceManager.GetString("DecimalTextBox_OnValidating_NbNotBelow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Vous ne pouvez pas choisir un nombre supérieur à {0}.
        /// </summary>
        internal static string DecimalTextBox_OnValidating_NbNotOver {
            get {
                return ResourceManager.GetString("DecimalTextBox_OnValidating_NbNotOver", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Vous devez inscrire un nombre!.
        /// </summary>
        internal static string DecimalTextBox_OnValidating_NbNotValid {
            get {
                return ResourceManager.GetString("DecimalTextBox_OnValidating_NbNotValid", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Les deux dimensions doivent être différentes..
        /// </summary>
        internal static string LabeledComboBox_LockComboSize_ArgumentException {
            get {
                return ResourceManager.GetString("LabeledComboBox_LockComboSize_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée du type System.Drawing.Icon.
        /// </summary>
        internal static System.Drawing.Icon NoIcon {
            get {
                object obj = ResourceManager.GetObject("NoIcon", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée du type System.Drawing.Icon.
        /// </summary>
        internal static System.Drawing.Icon OK {
            get {
                object obj = ResourceManager.GetObject("OK", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée du type System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap Open_Context {
            get {
                object obj = ResourceManager.GetObject("Open_Context", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée du type System.Drawing.Icon.
        /// </summary>
        internal static System.Drawing.Icon RedCross {
            get {
                object obj = ResourceManager.GetObject("RedCross", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Recherche une ressource localisée du type System.Drawing.Icon.
        /// </summary>
        internal static System.Drawing.Icon Warning {
            get {
                object obj = ResourceManager.GetObject("Warning", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
    }
}
