namespace GallaTor.TimeDateHelpers {
    using System;
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Globalization;
    using System.Resources;
    
    
    /// <summary>
    ///   Une classe de ressource fortement typée, destinée, entre autres, à la consultation des chaînes localisées.
    /// </summary>
    // Cette classe a été générée automatiquement par la classe StronglyTypedResourceBuilder
    // à l'aide d'un outil, tel que ResGen ou Visual Studio.
    // Pour ajouter ou supprimer un membre, modifiez votre fichier .ResX, puis réexécutez ResGen
    // avec l'option /str ou régénérez votre projet VS.
    [GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class CB_TimeDateHelpers {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal CB_TimeDateHelpers() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if ((resourceMan == null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.TimeDateHelpers.CB_TimeDateHelpers", typeof(CB_TimeDateHelpers).Assembly);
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
        ///   Recherche une chaîne localisée semblable à Chaîne null ou vide.
        /// </summary>
        internal static string Annee_Day_ArgumentException {
            get {
                return ResourceManager.GetString("Annee_Day_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à La période n&apos;est pas indiquée : {0}.
        /// </summary>
        internal static string Annee_DonneJourPeriode_ArgumentException {
            get {
                return ResourceManager.GetString("Annee_DonneJourPeriode_ArgumentException", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;année du début de la liste doit être compris entre 100 et COM_TIMEDATEHELPERS_SPECIAL_ANNEE_MAX_YEAR.
        /// </summary>
        internal static string Annee_GetAnnees_YearBegin_ArgumentException {
            get {
                return ResourceManager.GetString("Annee_GetAnnees_YearBegin_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;année de fin de la liste doit être compris entre 100 et COM_TIMEDATEHELPERS_SPECIAL_ANNEE_MAX_YEAR.
        /// </summary>
        internal static string Annee_GetAnnees_YearEnd_ArgumentException {
            get {
                return ResourceManager.GetString("Annee_GetAnnees_YearEnd_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;année de début {0} est plus grande que l&apos;année de fin {1}.
        /// </summary>
        internal static string Annee_GetAnnees_Years_ArgumentException {
            get {
                return ResourceManager.GetString("Annee_GetAnnees_Years_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le mois doit être compris entre bornes.
        /// </summary>
        internal static string Annee_Month_ArgumentException {
            get {
                return ResourceManager.GetString("Annee_Month_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Year must be 2 or 4 number !.
        /// </summary>
        internal static string Annee_New_Length_InvalidOperationException {
            get {
                return ResourceManager.GetString("Annee_New_Length_InvalidOperationException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible de convertir correctement l&apos;année !.
        /// </summary>
        internal static string Annee_New_Parse_InvalidOperationException {
            get {
                return ResourceManager.GetString("Annee_New_Parse_InvalidOperationException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible de convertir correctement l&apos;année passée en paramètre !.
        /// </summary>
        internal static string Annee_New_Value_InvalidOperationException {
            get {
                return ResourceManager.GetString("Annee_New_Value_InvalidOperationException", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Calendrier inconnu : {0}.
        /// </summary>
        internal static string Calendrier_GetCulture_ArgumentException {
            get {
                return ResourceManager.GetString("Calendrier_GetCulture_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Type de durée inconnu : {0}.
        /// </summary>
        internal static string Duree_GetLibelle_ArgumentException {
            get {
                return ResourceManager.GetString("Duree_GetLibelle_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le type de calendrier est nul (Calendrier.FrenchFrance, Calendrier.HebrewIsrael, Calendrier.ArabicLibya).
        /// </summary>
        internal static string Jour_GetAllDaysOfMonth_Calendrier_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_GetAllDaysOfMonth_Calendrier_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Les jours sont mal renseignés : lundi =&gt; dimanche !.
        /// </summary>
        internal static string Jour_GetDays_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_GetDays_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le type de calendrier est nul (Calendrier.FrenchFrance, Calendrier.HebrewIsrael, Calendrier.ArabicLibya).
        /// </summary>
        internal static string Jour_GetDays_Calendrier_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_GetDays_Calendrier_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;année est incorrecte.
        /// </summary>
        internal static string Jour_GetDays_YearBegin_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_GetDays_YearBegin_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;année est incorrecte.
        /// </summary>
        internal static string Jour_GetDays_YearEnd_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_GetDays_YearEnd_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numéro du jour doit être compris entre bornes.
        /// </summary>
        internal static string Jour_InitializeVariables_Day_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_InitializeVariables_Day_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numéro du mois doit être compris entre bornes.
        /// </summary>
        internal static string Jour_InitializeVariables_Month_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_InitializeVariables_Month_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numéro de l&apos;année doit être compris entre bornes.
        /// </summary>
        internal static string Jour_InitializeVariables_Year_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_InitializeVariables_Year_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numéro du jour doit être compris entre bornes.
        /// </summary>
        internal static string Jour_New_Day_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_New_Day_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numéro du mois doit être compris entre bornes.
        /// </summary>
        internal static string Jour_New_Month_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_New_Month_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à La longueur de la date est incorrecte : {0}.
        /// </summary>
        internal static string Jour_New_Parse_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_New_Parse_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numéro de l&apos;année doit être compris entre bornes.
        /// </summary>
        internal static string Jour_New_Year_ArgumentException {
            get {
                return ResourceManager.GetString("Jour_New_Year_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le type de calendrier est nul (Calendrier.FrenchFrance, Calendrier.HebrewIsrael, Calendrier.ArabicLibya).
        /// </summary>
        internal static string JourFerieSet_Ctor_Calendrier_ArgumentException {
            get {
                return ResourceManager.GetString("JourFerieSet_Ctor_Calendrier_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Numéro de jour doit être compris entre bornes !.
        /// </summary>
        internal static string Mois_DonneJour_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_DonneJour_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le paramètre du type de période n&apos;est pas correct : {0}.
        /// </summary>
        internal static string Mois_GetMonth_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_GetMonth_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;année du début de la liste doit être compris entre 100 et COM_TIMEDATEHELPERS_SPECIAL_ANNEE_MAX_YEAR.
        /// </summary>
        internal static string Mois_GetMonth_YearBegin_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_GetMonth_YearBegin_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;année de fin de la liste doit être compris entre 100 et COM_TIMEDATEHELPERS_SPECIAL_ANNEE_MAX_YEAR.
        /// </summary>
        internal static string Mois_GetMonth_YearEnd_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_GetMonth_YearEnd_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le type de calendrier est nul (Calendrier.FrenchFrance, Calendrier.HebrewIsrael, Calendrier.ArabicLibya).
        /// </summary>
        internal static string Mois_InitializeVariables_Calendrier_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_InitializeVariables_Calendrier_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numéro du mois doit être compris entre COM_TIMEDATEHELPERS_MONTH_MIN et COM_TIMEDATEHELPERS_MONTH_MAX.
        /// </summary>
        internal static string Mois_InitializeVariables_Month_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_InitializeVariables_Month_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numéro de l&apos;année doit être compris entre 100 et COM_TIMEDATEHELPERS_SPECIAL_ANNEE_MAX_YEAR.
        /// </summary>
        internal static string Mois_InitializeVariables_Year_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_InitializeVariables_Year_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numéro du mois doit être compris entre bornes.
        /// </summary>
        internal static string Mois_New_Month_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_New_Month_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à La longueur du mois est incorrecte : {0}.
        /// </summary>
        internal static string Mois_New_Parse_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_New_Parse_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numéro de l&apos;année doit être compris entre bornes.
        /// </summary>
        internal static string Mois_New_Year_ArgumentException {
            get {
                return ResourceManager.GetString("Mois_New_Year_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Période indiquée est incorrecte : {0}.
        /// </summary>
        internal static string Periode_InitializeVariables_ArgumentException {
            get {
                return ResourceManager.GetString("Periode_InitializeVariables_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à DayNumber doit se trouver entre 1 et 7.
        /// </summary>
        internal static string Semaine_DayNumber_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_DayNumber_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numéro du décalage doit être compris entre 0 et 6.
        /// </summary>
        internal static string Semaine_Decalage_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_Decalage_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Semaine courante non initialisé !.
        /// </summary>
        internal static string Semaine_GetDay_InvalidOperationtException {
            get {
                return ResourceManager.GetString("Semaine_GetDay_InvalidOperationtException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Jour non correct : {0}.
        /// </summary>
        internal static string Semaine_GetDayOfWeek_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_GetDayOfWeek_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le calendrier utilisé est invalide : {0}.
        /// </summary>
        internal static string Semaine_GetWeeks_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_GetWeeks_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;année est incorrecte.
        /// </summary>
        internal static string Semaine_GetWeeks_YearBegin_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_GetWeeks_YearBegin_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;année est incorrecte.
        /// </summary>
        internal static string Semaine_GetWeeks_YearEnd_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_GetWeeks_YearEnd_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le type de calendrier est nul (Calendrier.FrenchFrance, Calendrier.HebrewIsrael, Calendrier.ArabicLibya).
        /// </summary>
        internal static string Semaine_InitializeVariables_Calendar_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_InitializeVariables_Calendar_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numéro du la semaine doit être compris dans les bornes indiquées par le mois.
        /// </summary>
        internal static string Semaine_InitializeVariables_Week_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_InitializeVariables_Week_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numéro de l&apos;année doit être compris entre bornes.
        /// </summary>
        internal static string Semaine_InitializeVariables_Year_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_InitializeVariables_Year_ArgumentException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à La longueur de la Semaine est incorrecte : {0}.
        /// </summary>
        internal static string Semaine_New_WeekString_ArgumentException {
            get {
                return ResourceManager.GetString("Semaine_New_WeekString_ArgumentException", resourceCulture);
            }
        }
    }
}
