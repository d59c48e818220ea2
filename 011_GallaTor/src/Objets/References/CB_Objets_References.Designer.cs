namespace GallaTor.Objets.References {
    
    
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
    internal class CB_Objets_References {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;

        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal CB_Objets_References() {
        }
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.Objets.References.CB_Objets_References", typeof(CB_Objets_References).Assembly);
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
        
        internal static string Annee_Day_ArgumentException {
            get {
                return ResourceManager.GetString("Annee_Day_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Annee_DonneJourPeriode_ArgumentException {
            get {
                return ResourceManager.GetString("Annee_DonneJourPeriode_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Annee_GetAnnees_YearBegin_ArgumentException {
            get {
                return ResourceManager.GetString("Annee_GetAnnees_YearBegin_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Annee_GetAnnees_YearEnd_ArgumentException {
            get {
                return ResourceManager.GetString("Annee_GetAnnees_YearEnd_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Annee_GetAnnees_Years_ArgumentException {
            get {
                return ResourceManager.GetString("Annee_GetAnnees_Years_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Annee_Month_ArgumentException {
            get {
                return ResourceManager.GetString("Annee_Month_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Annee_New_Length_InvalidOperationException {
            get {
                return ResourceManager.GetString("Annee_New_Length_InvalidOperationException", resourceCulture);
            }
        }
        
        internal static string Annee_New_Parse_InvalidOperationException {
            get {
                return ResourceManager.GetString("Annee_New_Parse_InvalidOperationException", resourceCulture);
            }
        }
        
        internal static string Annee_New_Value_InvalidOperationException {
            get {
                return ResourceManager.GetString("Annee_New_Value_InvalidOperationException", resourceCulture);
            }
        }
        
        internal static string Calendrier_GetCulture_ArgumentException {
            get {
                return ResourceManager.GetString("Calendrier_GetCulture_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Duree_GetLibelle_ArgumentException {
            get {
                return ResourceManager.GetString("Duree_GetLibelle_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Jour_GetAllDaysOfMonth_Calendrier_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_GetAllDaysOfMonth_Calendrier_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Jour_GetDays_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_GetDays_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Jour_GetDays_Calendrier_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_GetDays_Calendrier_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Jour_GetDays_YearBegin_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_GetDays_YearBegin_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Jour_GetDays_YearEnd_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_GetDays_YearEnd_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Jour_InitializeVariables_Day_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_InitializeVariables_Day_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Jour_InitializeVariables_Month_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_InitializeVariables_Month_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Jour_InitializeVariables_Year_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_InitializeVariables_Year_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Jour_New_Day_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_New_Day_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Jour_New_Month_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_New_Month_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Jour_New_Parse_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_New_Parse_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Jour_New_Year_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_New_Year_ArgumentException", resourceCulture);
            }
        }
        
        internal static string JourFerieSet_Ctor_Calendrier_ArgumentException {
            get {
                return ResourceManager.GetString("JourFerieSet_Ctor_Calendrier_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Mois_DonneJour_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_DonneJour_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Mois_GetMonth_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_GetMonth_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Mois_GetMonth_YearBegin_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_GetMonth_YearBegin_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Mois_GetMonth_YearEnd_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_GetMonth_YearEnd_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Mois_InitializeVariables_Calendrier_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_InitializeVariables_Calendrier_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Mois_InitializeVariables_Month_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_InitializeVariables_Month_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Mois_InitializeVariables_Year_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_InitializeVariables_Year_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Mois_New_Month_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_New_Month_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Mois_New_Parse_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_New_Parse_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Mois_New_Year_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_New_Year_ArgumentException", resourceCulture);
            }
        }
        
        internal static string ParamDiversNotSetException_New_Message {
            get {
                return ResourceManager.GetString("ParamDiversNotSetException_New_Message", resourceCulture);
            }
        }
        
        internal static string Periode_InitializeVariables_ArgumentException {
            get {
                return ResourceManager.GetString("Periode_InitializeVariables_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Semaine_DayNumber_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_DayNumber_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Semaine_Decalage_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_Decalage_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Semaine_GetDay_InvalidOperationtException {
            get {
                return ResourceManager.GetString("Semaine_GetDay_InvalidOperationtException", resourceCulture);
            }
        }
        
        internal static string Semaine_GetDayOfWeek_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_GetDayOfWeek_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Semaine_GetWeeks_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_GetWeeks_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Semaine_GetWeeks_YearBegin_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_GetWeeks_YearBegin_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Semaine_GetWeeks_YearEnd_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_GetWeeks_YearEnd_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Semaine_InitializeVariables_Calendar_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_InitializeVariables_Calendar_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Semaine_InitializeVariables_Week_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_InitializeVariables_Week_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Semaine_InitializeVariables_Year_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_InitializeVariables_Year_ArgumentException", resourceCulture);
            }
        }
        
        internal static string Semaine_New_WeekString_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_New_WeekString_ArgumentException", resourceCulture);
            }
        }
    }
}
