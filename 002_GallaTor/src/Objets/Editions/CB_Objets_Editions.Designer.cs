namespace GallaTor.Objets.Editions {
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
    internal class CB_Objets_Editions {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal CB_Objets_Editions() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.GallaTor.Objets.Editions.CB_Objets_Editions", typeof(CB_Objets_Editions).Assembly);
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
        ///   Recherche une chaîne localisée semblable à Une erreur est survenue pendat la création de l&apos;état.
        /// </summary>
        internal static string BaseDocument_New_ArgumentOutOfRangeException {
            get {
                return ResourceManager.GetString("BaseDocument_New_ArgumentOutOfRangeException", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;état actuel ne permet pas la sauvegarde sous forme de document PDF.
        /// </summary>
        internal static string BaseDocument_SaveAsPdfFile_NotSupportedException {
            get {
                return ResourceManager.GetString("BaseDocument_SaveAsPdfFile_NotSupportedException", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le code externe doit être renseigné..
        /// </summary>
        internal static string BaseEditHisto_OnValidating_CodeExterne {
            get {
                return ResourceManager.GetString("BaseEditHisto_OnValidating_CodeExterne", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le modèle d&apos;édition associé doit être renseigné..
        /// </summary>
        internal static string BaseEditHisto_OnValidating_CodeModele {
            get {
                return ResourceManager.GetString("BaseEditHisto_OnValidating_CodeModele", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le lien externe doit être renseigné..
        /// </summary>
        internal static string BaseEditHisto_OnValidating_ExternalLink {
            get {
                return ResourceManager.GetString("BaseEditHisto_OnValidating_ExternalLink", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le mode d&apos;édition doit être renseigné..
        /// </summary>
        internal static string BaseEditHisto_OnValidating_ModeEdition {
            get {
                return ResourceManager.GetString("BaseEditHisto_OnValidating_ModeEdition", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à La saisie est incomplète pour le modèle chargé..
        /// </summary>
        internal static string BaseEditHisto_OnValidating_SaisieIncomplete {
            get {
                return ResourceManager.GetString("BaseEditHisto_OnValidating_SaisieIncomplete", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Les suivis de l&apos;histo d&apos;edition en doivent être cohérents.
        /// </summary>
        internal static string BaseEditHisto_OnValidating_Suivis {
            get {
                return ResourceManager.GetString("BaseEditHisto_OnValidating_Suivis", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;identifiant interne identifiant l&apos;entité métier doit être renseigné..
        /// </summary>
        internal static string BaseEditHistoSuivi_IdentiteEntiteMetier {
            get {
                return ResourceManager.GetString("BaseEditHistoSuivi_IdentiteEntiteMetier", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Initial.
        /// </summary>
        internal static string BaseEditHistoSuivi_LibelleRelance_Initial {
            get {
                return ResourceManager.GetString("BaseEditHistoSuivi_LibelleRelance_Initial", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à n°.
        /// </summary>
        internal static string BaseEditHistoSuivi_LibelleRelance_RelanceNum {
            get {
                return ResourceManager.GetString("BaseEditHistoSuivi_LibelleRelance_RelanceNum", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à En attente de réponse.
        /// </summary>
        internal static string BaseEditHistoSuivi_LibelleSuivi_AttenteReponse {
            get {
                return ResourceManager.GetString("BaseEditHistoSuivi_LibelleSuivi_AttenteReponse", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Pas d&apos;action à ce jour.
        /// </summary>
        internal static string BaseEditHistoSuivi_LibelleSuivi_NonSuivi {
            get {
                return ResourceManager.GetString("BaseEditHistoSuivi_LibelleSuivi_NonSuivi", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Relance.
        /// </summary>
        internal static string BaseEditHistoSuivi_LibelleSuivi_Relance {
            get {
                return ResourceManager.GetString("BaseEditHistoSuivi_LibelleSuivi_Relance", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Réponse reçue.
        /// </summary>
        internal static string BaseEditHistoSuivi_LibelleSuivi_Repondu {
            get {
                return ResourceManager.GetString("BaseEditHistoSuivi_LibelleSuivi_Repondu", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;identifiant interne identifiant l&apos;histo d&apos;édition doit être renseigné..
        /// </summary>
        internal static string BaseEditHistoSuivi_OnValidating_CdEditHisto {
            get {
                return ResourceManager.GetString("BaseEditHistoSuivi_OnValidating_CdEditHisto", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Cohérence requise entre la date de réponse et l&apos;identifiant interne dde réponse renseigné..
        /// </summary>
        internal static string BaseEditHistoSuivi_OnValidating_CdReponse_NotDtReponse {
            get {
                return ResourceManager.GetString("BaseEditHistoSuivi_OnValidating_CdReponse_NotDtReponse", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Date de service et date d&apos;historisation doivent correspondre..
        /// </summary>
        internal static string BaseEditHistoSuivi_OnValidating_DtHeEdition {
            get {
                return ResourceManager.GetString("BaseEditHistoSuivi_OnValidating_DtHeEdition", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Cohérence requise entre la date de réponse et l&apos;identifiant interne dde réponse renseigné..
        /// </summary>
        internal static string BaseEditHistoSuivi_OnValidating_NotCdReponse_DtReponse {
            get {
                return ResourceManager.GetString("BaseEditHistoSuivi_OnValidating_NotCdReponse_DtReponse", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le document de suivi n&apos;est pas dans un état cohérent..
        /// </summary>
        internal static string BaseEditHistoSuivi_OnValidating_SaisieIncomplete {
            get {
                return ResourceManager.GetString("BaseEditHistoSuivi_OnValidating_SaisieIncomplete", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à N° client.
        /// </summary>
        internal static string BaseEditHistoSuivi_TypeEntiteMetier {
            get {
                return ResourceManager.GetString("BaseEditHistoSuivi_TypeEntiteMetier", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Vous devez fournir une version persistante de la vue de l&apos;histo d&apos;édition..
        /// </summary>
        internal static string BaseEditHistoView_CreateView_EstPersistantExceptionMessage {
            get {
                return ResourceManager.GetString("BaseEditHistoView_CreateView_EstPersistantExceptionMessage", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Vous devez fournir une version persistante de la vue de l&apos;histo d&apos;édition..
        /// </summary>
        internal static string BaseEditHistoView_CreateView_IsDirtyExceptionMessage {
            get {
                return ResourceManager.GetString("BaseEditHistoView_CreateView_IsDirtyExceptionMessage", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Vous devez fournir un rang supérieur à 0 pour renouveller un document, ou nul ou 0 pour une nouvelle création..
        /// </summary>
        internal static string BaseEditHistoView_CreateView_RangExceptionMessage {
            get {
                return ResourceManager.GetString("BaseEditHistoView_CreateView_RangExceptionMessage", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Seule l&apos;histo d&apos;édition initiale peut fournir une mise à jour sur un seul et même numéro de référence = nul/0/1..
        /// </summary>
        internal static string BaseEditionsCatalogue_GetEdition_InvalidOperationException {
            get {
                return ResourceManager.GetString("BaseEditionsCatalogue_GetEdition_InvalidOperationException", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Aucun modèle de document n&apos;est disponible pour {0}.
        /// </summary>
        internal static string BaseEditionsCatalogue_GetEdition_ModelNotFound_Message {
            get {
                return ResourceManager.GetString("BaseEditionsCatalogue_GetEdition_ModelNotFound_Message", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Modèle de document introuvable.
        /// </summary>
        internal static string BaseEditionsCatalogue_GetEdition_ModelNotFound_Titel {
            get {
                return ResourceManager.GetString("BaseEditionsCatalogue_GetEdition_ModelNotFound_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le catalogue est déjà chargé..
        /// </summary>
        internal static string BaseEditionsCatalogue_InternalLoadEditions_InvalidOperationException {
            get {
                return ResourceManager.GetString("BaseEditionsCatalogue_InternalLoadEditions_InvalidOperationException", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à La méthode doit être implémenté dans les classes dérivées.
        /// </summary>
        internal static string BaseEtat_Apercu_NotImplementedException {
            get {
                return ResourceManager.GetString("BaseEtat_Apercu_NotImplementedException", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;état ne permet pas le mode d&apos;impression demandé..
        /// </summary>
        internal static string BaseEtat_EtatPrintType_InvalidOperationException {
            get {
                return ResourceManager.GetString("BaseEtat_EtatPrintType_InvalidOperationException", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Le numérotage des pages n&apos;est pas autorisé.
        /// </summary>
        internal static string BaseEtat_OnPaggingOverflow_Exception {
            get {
                return ResourceManager.GetString("BaseEtat_OnPaggingOverflow_Exception", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;état actuel ne permet pas la sauvegarde sous forme de document PDF.
        /// </summary>
        internal static string BaseEtat_PDF_NotSupportedException {
            get {
                return ResourceManager.GetString("BaseEtat_PDF_NotSupportedException", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à {0}/{1}.
        /// </summary>
        internal static string BaseEtat_PrintBasDePage_Text {
            get {
                return ResourceManager.GetString("BaseEtat_PrintBasDePage_Text", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Aucun élément n&apos;est associé au modèle &lt;{0}&gt; édité..
        /// </summary>
        internal static string BaseEtat_PromptInfoNoElement_Message {
            get {
                return ResourceManager.GetString("BaseEtat_PromptInfoNoElement_Message", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impression inutile.
        /// </summary>
        internal static string BaseEtat_PromptInfoNoElement_Titel {
            get {
                return ResourceManager.GetString("BaseEtat_PromptInfoNoElement_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Vous devez initialiser tous les paramètres de l&apos;état.
        /// </summary>
        internal static string BaseEtat_PromptParamNotInitialized_Message {
            get {
                return ResourceManager.GetString("BaseEtat_PromptParamNotInitialized_Message", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Paramètres non définis.
        /// </summary>
        internal static string BaseEtat_PromptParamNotInitialized_Titel {
            get {
                return ResourceManager.GetString("BaseEtat_PromptParamNotInitialized_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible d&apos;enregistrer l&apos;élément tant que la fermeture du document n&apos;est pas achevée..
        /// </summary>
        internal static string BaseEtatDocument_InternalWriteData_InvalidOperationException_DocClosedError {
            get {
                return ResourceManager.GetString("BaseEtatDocument_InternalWriteData_InvalidOperationException_DocClosedError", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à La mise à jour de l&apos;état de l&apos;élément n&apos;est pas possible pour un document déjà imprimé..
        /// </summary>
        internal static string BaseEtatDocument_InternalWriteData_InvalidOperationException_DocPrinted {
            get {
                return ResourceManager.GetString("BaseEtatDocument_InternalWriteData_InvalidOperationException_DocPrinted", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible d&apos;enregistrer l&apos;élément tant que la fermeture du document n&apos;est pas achevée..
        /// </summary>
        internal static string BaseEtatDocument_Print_InvalidOperationException_DocClosedError {
            get {
                return ResourceManager.GetString("BaseEtatDocument_Print_InvalidOperationException_DocClosedError", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impression impossible pour un document déjà imprimé..
        /// </summary>
        internal static string BaseEtatDocument_Print_InvalidOperationException_DocPrinted {
            get {
                return ResourceManager.GetString("BaseEtatDocument_Print_InvalidOperationException_DocPrinted", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impression impossible en l&apos;absence de toutes les valeurs nécessaires au traitement du document..
        /// </summary>
        internal static string BaseEtatDocument_Print_InvalidOperationException_DocWaitingData {
            get {
                return ResourceManager.GetString("BaseEtatDocument_Print_InvalidOperationException_DocWaitingData", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à La réinitialisation est refusée si un groupe de champs a déjà été renseigné..
        /// </summary>
        internal static string BaseEtatDocument_ResetWrittenData_ResetDenied {
            get {
                return ResourceManager.GetString("BaseEtatDocument_ResetWrittenData_ResetDenied", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible d&apos;enregistrer l&apos;élément tant que la fermeture du document n&apos;est pas achevée..
        /// </summary>
        internal static string BaseEtatDocument_SaveAsPdfFile_InvalidOperationException_DocClosedError {
            get {
                return ResourceManager.GetString("BaseEtatDocument_SaveAsPdfFile_InvalidOperationException_DocClosedError", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impression impossible pour un document déjà imprimé..
        /// </summary>
        internal static string BaseEtatDocument_SaveAsPdfFile_InvalidOperationException_DocPrinted {
            get {
                return ResourceManager.GetString("BaseEtatDocument_SaveAsPdfFile_InvalidOperationException_DocPrinted", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impression impossible en l&apos;absence de toutes les valeurs nécessaires au traitement du document..
        /// </summary>
        internal static string BaseEtatDocument_SaveAsPdfFile_InvalidOperationException_DocWaitingData {
            get {
                return ResourceManager.GetString("BaseEtatDocument_SaveAsPdfFile_InvalidOperationException_DocWaitingData", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à La recherche des documents est en cours..
        /// </summary>
        internal static string BasePublipostage_ChooseDocuments_Message {
            get {
                return ResourceManager.GetString("BasePublipostage_ChooseDocuments_Message", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à la méthode doit être implémentée dans les classes dérivées.
        /// </summary>
        internal static string BasePublipostage_ChooseDocuments_NotImplementedException {
            get {
                return ResourceManager.GetString("BasePublipostage_ChooseDocuments_NotImplementedException", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Recherche en cours....
        /// </summary>
        internal static string BasePublipostage_ChooseDocuments_StatusMessage {
            get {
                return ResourceManager.GetString("BasePublipostage_ChooseDocuments_StatusMessage", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Fusion des éléments....
        /// </summary>
        internal static string BasePublipostage_ChooseDocuments_Titel {
            get {
                return ResourceManager.GetString("BasePublipostage_ChooseDocuments_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Fermeture des différents éléments....
        /// </summary>
        internal static string BasePublipostage_CloseDocuments_StatusMessage {
            get {
                return ResourceManager.GetString("BasePublipostage_CloseDocuments_StatusMessage", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Elément éligible.
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElement_AjoutElement {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElement_AjoutElement", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Ajout en cours de l&apos;élément....
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElement_AjoutEnCours {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElement_AjoutEnCours", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;élément {0} est non autorisé..
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElement_AjoutNonAutorise_Message {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElement_AjoutNonAutorise_Message", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Élément non autorisé.
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElement_AjoutNonAutorise_Titel {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElement_AjoutNonAutorise_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;élément {0} existe déjà dans la liste..
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElement_DoublonDansLaListe_Message {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElement_DoublonDansLaListe_Message", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Élément déjà présent.
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElement_DoublonDansLaListe_Titel {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElement_DoublonDansLaListe_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;élément {0} contient des imperfections.
        ///
        ///Vous devez effectuer les vérifications voulues dans le fichier source..
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElement_ElementNonValide_Message {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElement_ElementNonValide_Message", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Élément non conforme.
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElement_ElementNonValide_Titel {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElement_ElementNonValide_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à La méthode d&apos;accés aux éléments ne permet pas de définir l&apos;entité &lt;Entity&gt; de façon sûre..
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElement_EntityNotDefinied_Message {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElement_EntityNotDefinied_Message", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Chargement de l&apos;élément impossible.
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElement_EntityNotDefinied_Titel {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElement_EntityNotDefinied_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Validation de l&apos;entité de l&apos;élément....
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElement_ValidateEntity {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElement_ValidateEntity", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Éligiblité de la ligne de suivi.
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElementRelance_AjoutElement {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElementRelance_AjoutElement", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Évaluation de l&apos;éligiblité de la ligne de suivi....
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElementRelance_AjoutElementRelance {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElementRelance_AjoutElementRelance", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à La ligne de suivi {0} est inactive. Veuillez renseigner la date de réponse si ce n&apos;est pas déjà fait..
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElementRelance_AjoutNonAutorise_Message {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElementRelance_AjoutNonAutorise_Message", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Ligne de suivi inactive.
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElementRelance_AjoutNonAutorise_Titel {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElementRelance_AjoutNonAutorise_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à La ligne de suivi {0} existe déjà dans la liste..
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElementRelance_DoublonDansLaListe_Message {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElementRelance_DoublonDansLaListe_Message", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Doublon déjà présent.
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElementRelance_DoublonDansLaListe_Titel {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElementRelance_DoublonDansLaListe_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Validation de l&apos;élément en cours....
        /// </summary>
        internal static string BasePublipostage_InternalAjouterElementRelance_ValidationElementEnCours {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalAjouterElementRelance_ValidationElementEnCours", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Enregistrement des réponses au publipostage....
        /// </summary>
        internal static string BasePublipostage_InternalEnregistreReponse_ClotureValidationReponse {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalEnregistreReponse_ClotureValidationReponse", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;élément {0} n&apos;a pu être enregistré en cohérence avec l&apos;ensemble des publipostages.
        ///
        ///Raison de l&apos;erreur :
        ///{1}..
        /// </summary>
        internal static string BasePublipostage_InternalEnregistreReponse_ReponseNonEnregistree_Message {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalEnregistreReponse_ReponseNonEnregistree_Message", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Élément non enregistrable.
        /// </summary>
        internal static string BasePublipostage_InternalEnregistreReponse_ReponseNonEnregistree_Titel {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalEnregistreReponse_ReponseNonEnregistree_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Validation de la réponse saisie en cours....
        /// </summary>
        internal static string BasePublipostage_InternalEnregistreReponse_ValidationReponseEnCours {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalEnregistreReponse_ValidationReponseEnCours", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Sauvegarde en cours....
        /// </summary>
        internal static string BasePublipostage_InternalSaveAsPdfFile_SauvegardeEnCours {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalSaveAsPdfFile_SauvegardeEnCours", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Suppression élément....
        /// </summary>
        internal static string BasePublipostage_InternalSupprimerElement_SuppressionElementEnCours {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalSupprimerElement_SuppressionElementEnCours", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Suppression de la ligne de suivi....
        /// </summary>
        internal static string BasePublipostage_InternalSupprimerElementRelance_SuppressionElementEnCours {
            get {
                return ResourceManager.GetString("BasePublipostage_InternalSupprimerElementRelance_SuppressionElementEnCours", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible d&apos;identifier le mode de publipostage à utiliser.
        ///
        ///
        ///Raison : le mode d&apos;experience n&apos;a pas été correctement initialisé.
        ///L&apos;état obtenu par défaut n&apos;a pas pu être remplacé par un état plus précis..
        /// </summary>
        internal static string BasePublipostage_LoadGroups_ModeEditionNonDefini {
            get {
                return ResourceManager.GetString("BasePublipostage_LoadGroups_ModeEditionNonDefini", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impossible de remplir le dictionnaire des groupes de documents.
        ///
        ///
        ///Raison : le modèle demandé par le type {0} n&apos;existe pas à la date du {1:d} ou est mal défini..
        /// </summary>
        internal static string BasePublipostage_LoadGroups_NoModel {
            get {
                return ResourceManager.GetString("BasePublipostage_LoadGroups_NoModel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Ouverture et génération des éléments....
        /// </summary>
        internal static string BasePublipostage_OpenDocuments_StatusMessage {
            get {
                return ResourceManager.GetString("BasePublipostage_OpenDocuments_StatusMessage", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Choix de l&apos;imprimante pour les documents....
        /// </summary>
        internal static string BasePublipostage_Print_ChoixImprimante {
            get {
                return ResourceManager.GetString("BasePublipostage_Print_ChoixImprimante", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à la méthode doit être implémentée dans les classes dérivées.
        /// </summary>
        internal static string BasePublipostage_Print_ChoixImprimante_NotImplementedException {
            get {
                return ResourceManager.GetString("BasePublipostage_Print_ChoixImprimante_NotImplementedException", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Finalisation du publipostage....
        /// </summary>
        internal static string BasePublipostage_Print_CloturePublipostage {
            get {
                return ResourceManager.GetString("BasePublipostage_Print_CloturePublipostage", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Enregistrement des différents éléments....
        /// </summary>
        internal static string BasePublipostage_Print_EnregistrementEnCours {
            get {
                return ResourceManager.GetString("BasePublipostage_Print_EnregistrementEnCours", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impression des différents éléments....
        /// </summary>
        internal static string BasePublipostage_Print_ImpressionEnCours {
            get {
                return ResourceManager.GetString("BasePublipostage_Print_ImpressionEnCours", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Impression des différents éléments {0}....
        /// </summary>
        internal static string BasePublipostage_Print_ImpressionEnCours_WithParam {
            get {
                return ResourceManager.GetString("BasePublipostage_Print_ImpressionEnCours_WithParam", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Initialisation du publipostage....
        /// </summary>
        internal static string BasePublipostage_Print_InitialisationPublipostage {
            get {
                return ResourceManager.GetString("BasePublipostage_Print_InitialisationPublipostage", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;impression et/ou l&apos;enregistrement des documents a provoqué l&apos;erreur suivante :
        ///
        ///{0}.
        /// </summary>
        internal static string BasePublipostage_Print_PrintError_Message {
            get {
                return ResourceManager.GetString("BasePublipostage_Print_PrintError_Message", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Erreur d&apos;impression.
        /// </summary>
        internal static string BasePublipostage_Print_PrintError_Titel {
            get {
                return ResourceManager.GetString("BasePublipostage_Print_PrintError_Titel", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à L&apos;objet métier sous-jacent à l&apos;élément {0} n&apos;a pas pu être chargé..
        /// </summary>
        internal static string BasePublipostage_Reedition_EntityNotLoaded_Message {
            get {
                return ResourceManager.GetString("BasePublipostage_Reedition_EntityNotLoaded_Message", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Entité métier non trouvée.
        /// </summary>
        internal static string BasePublipostage_Reedition_EntityNotLoaded_Titel {
            get {
                return ResourceManager.GetString("BasePublipostage_Reedition_EntityNotLoaded_Titel", resourceCulture);
            }
        }
    }
}
