using System;
using System.Drawing.Printing;
using GallaTor.Objets;
using GallaTor.Objets.Core;
using GallaTor.Objets.References;
using GallaTor.UI.Core;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Représente la gestion d'un publipostage de masse. Elle effectue automatiquement la composition des lettres, la validation des réponses et l'impression des lettres.
    /// </summary>
    public interface IBasePublipostage : IUserInterfaceComplientEvents
    {
        /// <summary>
        /// Renvoie le type d'entité correspondant à l'objet géré par cette classe.
        /// </summary>
        Type BaseEntityType { get; }
        /// <summary>
        /// Renvoie la liste des entités à traiter pour ce publipostage.
        /// </summary>
        /// <remarks>Cette liste ne contient jamais d'entités qui n'ont pas eu à nous enjourney car on a déjà répondu ou parce qu'on les a exclus manuellement.</remarks>
        Core.IEntityCollection UntypedItems { get; }
        /// <summary>
        /// Obtient le mode de sélection des éléments de la liste à éditer.
        /// </summary>
        ModeEdition ItemSelectionMode { get; }
        /// <summary>
        /// Obtient le nombre d'entités actuellement inclues dans le processus d'impression des lettres/courriers.
        /// </summary>
        int NombreTotalSelectionne { get; }
        /// <summary>
        /// Obtient le nombre total d'entités à traiter pour le publipostage.
        /// </summary>
        int NombreTotal { get; }
        /// <summary>
        /// Obtient la liste des entités en relance qui ont déjà fait l'objet d'un courrier (s'il s'agit d'un publipostage de relance de courriers). Si aucun publipostage n'a eu lieu au préalable, cette liste est vide.
        /// </summary>
        /// <remarks>Trim est sans effet ici puisqu'on ne conserve dans cette liste que les documents qui ont déjà fait l'objet d'un courrier.</remarks>
        Core.IEntityCollection UntypedAttenteReponseItems { get; }
        /// <summary>
        /// Obtient le nombre des entités actuellement inclues dans le processus d'impression des relances de courrier s'il s'agit d'un publipostage de relance de courriers. Si aucun publipostage de masse n'a eu lieu au préalable, ce nombre est zéro.
        /// </summary>
        int NombreTotalAttenteReponseSelectionne { get; }
        /// <summary>
        /// Obtient le nombre d'entités en relance qui ont déjà fait l'objet d'un courrier (s'il s'agit d'un publipostage de relance de courriers). Si aucun publipostage de masse n'a eu lieu au préalable, ce nombre est zéro.
        /// </summary>
        int NombreTotalAttenteReponse { get; }
        /// <summary>
        /// Obtient la liste des entités à traiter pour ce publipostage en relance s'il s'agit d'un publipostage de relance d'un premier publipostage (par exemple, pour les prolongations de délai). Cette liste ne contient jamais d'entités qui n'ont pas eu à nous enjourney car on a déjà répondu ou parce qu'on les a exclus manuellement. Si aucun publipostage de masse n'a eu lieu au préalable, cette liste est vide.
        /// </summary>
        Core.IEntityCollection UntypdedRelanceItems { get; }
        /// <summary>
        /// Obtient le nombre total d'entités actuellement inclues dans le processus d'impression des lettres/courriers en relance s'il s'agit d'un publipostage de relance de courriers. Si aucun publipostage de masse n'a eu lieu au préalable, ce nombre est zéro.
        /// </summary>
        int NombreTotalRelanceSelectionne { get; }
        /// <summary>
        /// Obtient le nombre total d'entités à traiter pour le publipostage en relance s'il s'agit d'un publipostage de relance d'un premier publipostage (par exemple, pour les prolongations de délai). Si aucun publipostage de masse n'a eu lieu au préalable, ce nombre est zéro.
        /// </summary>
        int NombreTotalRelance { get; }
        /// <summary>
        /// Signale que le processus d'impression est en cours d'initialisation.
        /// </summary>
        event EventHandler PrintInitializing;
        /// <summary>
        /// Signale que le processus d'impression a commencé.
        /// </summary>
        event EventHandler PrintStarted;
        /// <summary>
        /// Signale que le processus d'impression est terminé.
        /// </summary>
        event EventHandler PrintFinished;
        /// <summary>
        /// Renvoie un booléen indiquant si le processus d'impression est déjà en cours.
        /// </summary>
        bool IsPrinting { get; }
        /// <summary>
        /// Renvoie le nombre d'éléments déjà imprimés lors du processus d'impression en cours.
        /// </summary>
        int NombreElementPrinted { get; }
        /// <summary>
        /// Renvoie le nombre d'éléments où une édition a été effectuée durant les deux processus d'impression.
        /// </summary>
        int NombreElementProcessed { get; }
        /// <summary>
        /// Démarre le processus d'impression, en mode partiel ou masse en fonction de ce qui a été défini plus tôt, et en considérant que l'utilisateur peut choisir les document à traiter.
        /// </summary>
        void Print();
        /// <summary>
        /// Démarre le processus d'impression, en mode partiel ou masse en fonction de ce qui a été défini plus tôt, et en considérant que l'utilisateur peut choisir les documents à traiter.
        /// </summary>
        /// <param name="bHistoriser">Détermine si l'impression doit être historisée.</param>
        void Print(bool bHistoriser);
        /// <summary>
        /// Démarre le processus d'impression, en mode partiel ou masse en fonction de ce qui a été défini plus tôt.
        /// </summary>
        /// <param name="bHistoriser">Détermine si l'impression doit être historisée.</param>
        /// <param name="bAllowChooseDocuments">Détermine si le processus peut spécifier l'impression des documents manuellement.</param>
        void Print(bool bHistoriser, bool bAllowChooseDocuments);
        /// <summary>
        /// Démarre le processus d'impression, en mode partiel ou masse en fonction de ce qui a été défini plus tôt.
        /// </summary>
        /// <param name="bHistoriser">Détermine si l'impression doit être historisée.</param>
        /// <param name="bAllowChooseDocuments">Détermine si le processus peut spécifier l'impression des documents manuellement.</param>
        /// <param name="ePrinter">Spécifie le nom et les propriétés de l'imprimante à utiliser durant l'impression.</param>
        void Print(bool bHistoriser, bool bAllowChooseDocuments, ChoosePrinterEventArgs ePrinter);
        /// <summary>
        /// Réédite des lettres déjà composées.
        /// </summary>
        /// <param name="edit">La liste des documents déjà édités pour réédition.</param>
        void Reedition(IEditHistoView edit);
        /// <summary>
        /// Réédite des lettres déjà composées.
        /// </summary>
        /// <param name="edit">La liste des documents déjà édités pour réédition.</param>
        /// <param name="bAllowChooseDocuments">Détermine si le processus peut spécifier l'impression des documents manuellement.</param>
        void Reedition(IEditHistoView edit, bool bAllowChooseDocuments);
        /// <summary>
        /// Réédite des lettres déjà composées.
        /// </summary>
        /// <param name="edit">La liste des documents déjà édités pour réédition.</param>
        /// <param name="bAllowChooseDocuments">Détermine si le processus peut spécifier l'impression des documents manuellement.</param>
        /// <param name="ePrinter">Spécifie le nom et les propriétés de l'imprimante à utiliser durant l'impression.</param>
        void Reedition(IEditHistoView edit, bool bAllowChooseDocuments, ChoosePrinterEventArgs ePrinter);
        /// <summary>
        /// Démarre le processus d'impression des relances, en mode partiel ou masse en fonction de ce qui a été défini plus tôt, et en considérant que l'utilisateur peut choisir les document à traiter.
        /// </summary>
        void PrintRelance();
        /// <summary>
        /// Démarre le processus d'impression des relances, en mode partiel ou masse en fonction de ce qui a été défini plus tôt, et en considérant que l'utilisateur peut choisir les documents à traiter.
        /// </summary>
        /// <param name="bHistoriser">Détermine si l'impression doit être historisée.</param>
        void PrintRelance(bool bHistoriser);
        /// <summary>
        /// Démarre le processus d'impression, en mode partiel ou masse en fonction de ce qui a été défini plus tôt.
        /// </summary>
        /// <param name="bHistoriser">Détermine si l'impression doit être historisée.</param>
        /// <param name="bAllowChooseDocuments">Détermine si le processus peut spécifier l'impression des documents manuellement.</param>
        void PrintRelance(bool bHistoriser, bool bAllowChooseDocuments);
        /// <summary>
        /// Démarre le processus d'impression, en mode partiel ou masse en fonction de ce qui a été défini plus tôt.
        /// </summary>
        /// <param name="bHistoriser">Détermine si l'impression doit être historisée.</param>
        /// <param name="bAllowChooseDocuments">Détermine si le processus peut spécifier l'impression des documents manuellement.</param>
        /// <param name="ePrinter">Spécifie le nom et les propriétés de l'imprimante à utiliser durant l'impression.</param>
        void PrintRelance(bool bHistoriser, bool bAllowChooseDocuments, ChoosePrinterEventArgs ePrinter);
        /// <summary>
        /// Signale qu'il n'existe pas de données en édition de masse.
        /// </summary>
        event EventHandler NoMasseData;
        /// <summary>
        /// Signale que les données en édition de masse ont été chargées.
        /// </summary>
        event EventHandler EditMasseLoaded;
        /// <summary>
        /// Signale que les données réponse ont été chargées et/ou que des contrôles doivent être rafraichis s'il y a lieu.
        /// </summary>
        event EventHandler ReponseDataLoaded;
        /// <summary>
        /// Signale qu'il n'existe pas de données en édition de réponse.
        /// </summary>
        event EventHandler NoReponseData;
        /// <summary>
        /// Signale que la vérification des réponses a débuté.
        /// </summary>
        event EventHandler ValidationReponseStarted;
        /// <summary>
        /// Signale que la vérification des réponses s'est terminée (surtout utile en mode multithread).
        /// </summary>
        event EventHandler ValidationReponseFinished;
        /// <summary>
        /// Obtient ou définit un booléen indiquant si les lettres envoyées (s'il s'agit d'un publipostage en édition de masse initiale) doivent être prises en suivi pour que, le cas échéant, une relance puisse être envoyée.
        /// </summary>
        bool AvecSuiviReponse { get; set; }
        /// <summary>
        /// Renvoie un booléen indiquant si on vérifie actuellement les réponses.
        /// </summary>
        bool IsValidatingReponse { get; }
        /// <summary>
        /// Renvoie un booléen indiquant si l'utilisateur peut choisir s'il souhaite ou non mettre les réponses en suivi.
        /// </summary>
        bool AutoriseChoixSuivi { get; }
        /// <summary>
        /// Signale que les données relances ont été chargées et/ou que des contrôles doivent être rafraichis s'il y a lieu.
        /// </summary>
        event EventHandler RelanceDataLoaded;
        /// <summary>
        /// Signale qu'il n'existe pas de données en relance.
        /// </summary>
        event EventHandler NoRelanceData;
        /// <summary>
        /// Signale qu'il n'existe pas de données de relance marquées comme étant encore en relance puisqu'il n'a pas eu réponse quelconque.
        /// </summary>
        event EventHandler RelanceNotExists;
        /// <summary>
        /// Sélectionne tous les éléments de cet objet pour l'impression.
        /// </summary>
        void SelectAll();
        /// <summary>
        /// Désélectionne tous les éléments, aucun document ne sera imprimé.
        /// </summary>
        void SelectNone();
        /// <summary>
        /// Retire les documents dans la liste s'il y a lieu et que la liste n'est pas en lecture seule.
        /// </summary>
        void ClearItems();
        /// <summary>
        /// Retire les documents dans la liste s'il y a lieu et que la liste n'est pas en lecture seule.
        /// </summary>
        void ClearAttenteReponseItems();
        /// <summary>
        /// Retire les documents dans la liste des relances s'il y a lieu et que la liste n'est pas en lecture seule.
        /// </summary>
        void ClearRelanceItems();
    }
    /// <summary>
    /// Définit l'interface de base que doit implanter un objet d'édition de document pour indiquer ses capacités de gestion.
    /// </summary>
    public interface ICapaciteEdition : ICapaciteGroupeDocument
    {
        /// <summary>
        /// Capability flags tell callers which of the reminder, mass, single-item and
        /// response-tracking flows this edition supports.
        /// </summary>
        bool CanEditRelance { get; }
        bool CanEditMasse { get; }
        bool CanEditPonctuelle { get; }
        bool CanSuiviReponse { get; }
        /// <summary>
        /// The concrete edition class to instantiate for this capability set.
        /// </summary>
        Type ClassType { get; }
    }
    /// <summary>
    /// Définit les capacités de gérer un type de document pour l'édition uniquement.
    /// </summary>
    public interface ICapaciteGroupeDocument
    {
        /// <summary>
        /// Renvoie le code du modèle de document auquel est lié l'objet implanté.
        /// </summary>
        int CodeModele { get; }
        /// <summary>
        /// Renvoie le titre du modèle de document.
        /// </summary>
        string Titre { get; }
        /// <summary>
        /// Indique si ce type d'édition permet les réeditions.
        /// </summary>
        bool HasReedition { get; }
        /// <summary>
        /// Indique si ce type d'édition doit être affiché dans les listes d'édition générale.
        /// </summary>
        bool ShowInList { get; }
    }

    /// <summary>
    /// An edition history entry: one letter composed from a model for an external object, with its
    /// ranked follow-ups (suivis) of reminders and responses.
    /// </summary>
    public interface IEditHisto : IUpdatableDataEntity
    {
        /// <summary>
        /// Obtient la clé primaire (pour le champ IDENTIFIANT en base de données).
        /// </summary>
        int Id { get; }
        /// <summary>
        /// Obtient ou définit le code interne de l'objet lié à l'édition.
        /// </summary>
        string CodeExterne { get; set; }
        /// <summary>
        /// Obtient ou définit le code du modèle de lettre utilisé.
        /// </summary>
        int CodeModele { get; set; }
        /// <summary>
        /// Obtient le modèle de document à éditer.
        /// </summary>
        BaseModeleEdition Modele { get; }
        /// <summary>
        /// Obtient le titre du modèle de document.
        /// </summary>
        string ModeleTitre { get; }
        /// <summary>
        /// Obtient ou définit le type d'édition effectuée.
        /// </summary>
        ModeEdition TypeEdition { get; set; }
        /// <summary>
        /// Obtient le nom du type d'édition.
        /// </summary>
        string LibelleTypeEdition { get; }
        /// <summary>
        /// Obtient ou définit le lien en base de données avec l'objet correspondant.
        /// </summary>
        BaseEditLinkedObject ExternalLink { get; set; }
        /// <summary>
        /// Obtient un booléen indiquant si les suivis liés ont déjà été chargés.
        /// </summary>
        bool LoadedSuivis { get; }
        /// <summary>
        /// Obtient la collection de suivis liés à cette entité.
        /// </summary>
        IUpdatableDataEntityCollection Suivis { get; }
        /// <summary>
        /// Obtient le dernier suivi inscrit pour cet élément.
        /// </summary>
        IEditHistoSuivi DernierSuivi { get; }
        /// <summary>
        /// Obtient le premier suivi inscrit, correspondant à l'original ou la première relance.
        /// </summary>
        IEditHistoSuivi SuiviInitial { get; }
        /// <summary>
        /// Renvoie le suivi correspondant au rang recherché.
        /// </summary>
        /// <param name="rang">Le rang de suivi recherché, inclant l'original/première relance.</param>
        IEditHistoSuivi GetSuivi(byte rang);
        /// <summary>
        /// Supprime le suivi dont le rang est passé en paramètre.
        /// </summary>
        /// <param name="rang">Le rang correspondant au document de suivi à supprimer. Ne peut jamais valoir 0 ou 1.</param>
        /// <remarks>Cette méthode est à utiliser avec précaution...</remarks>
        bool DeleteSuivi(byte rang);
        /// <summary>
        /// Ajoute le suivi passé en paramètre dans la collection.
        /// </summary>
        /// <param name="suivi">Le suivi à ajouter dans la collection.</param>
        bool AddSuivi(IEditHistoSuivi suivi);
    }

    /// <summary>
    /// One follow-up row of an edition history entry. Rang 0 is the initial letter, and higher
    /// ranks are later reminders.
    /// </summary>
    public interface IEditHistoSuivi : IUpdatableDataEntity
    {
        /// <summary>
        /// Obtient ou définit la clé étrangère qui identifie l'élément maître.
        /// </summary>
        int CodeEditHisto { get; set; }
        /// <summary>
        /// Obtient ou définit le numéro de relance (initiale en valant 0 par défaut).
        /// </summary>
        byte Rang { get; set; }
        /// <summary>
        /// Obtient ou définit la date et heure de l'édition.
        /// </summary>
        DateTime DateHeureEdition { get; set; }
        /// <summary>
        /// Indicates whether a response is expected and tracked for this rank.
        /// </summary>
        bool SuiviReponse { get; set; }
        /// <summary>
        /// The recorded response code, set through EnregistreReponse together with DateReponse.
        /// </summary>
        string CodeReponse { get; set; }
        DateTime DateReponse { get; set; }
        string LibelleRelance { get; }
        string LibelleSuivi { get; }
        /// <summary>
        /// Obtient un booléen indiquant si ce suivi est le dernier rang connu.
        /// </summary>
        bool EstDernierRang { get; }
        /// <summary>
        /// Obtient la valeur maximum du rang pour cette édition.
        /// </summary>
        byte RangMaximum { get; }
        /// <summary>
        /// Enregistre la réponse obtenue dans cette relance et met à jour la date du jour de la réponse.
        /// </summary>
        /// <param name="reponse">Le code de réponse à enregistrer.</param>
        void EnregistreReponse(string reponse);
        /// <summary>
        /// Pour cette édition de courrier ou relance, indique que l'édition n'a plus d'autre relance valable. Supprime donc les suivis inutiles s'il y a lieu.
        /// </summary>
        void AnnulerRelanceReponseEdition();
        /// <summary>
        /// Pour un document prit en suivi, indique que l'édition n'a plus d'autre relance valable. Supprime donc les suivis inutiles.
        /// </summary>
        void AnnulerRelanceReponseEditionSuivie();
    }

    /// <summary>
    /// A read-oriented view combining an edition history entry with its follow-up and third-party
    /// data. It may come from search results only, as IsDefinedEdit reports.
    /// </summary>
    public interface IEditHistoView : IEntity, ITiersInformation
    {
        /// <summary>
        /// Obtient le modèle ou l'entrée d'historique virtuel réprésentés par cette interface.
        /// </summary>
        IEditHisto EditHisto { get; }
        /// <summary>
        /// Obtient un booléen indiquant si l'objet a été explicitement instancié avec un modèle connu ou exclusivement à partir des résultats de Search.
        /// </summary>
        bool IsDefinedEdit { get; }
        /// <summary>
        /// Obtient la clé primaire (pour le champ IDENTIFIANT en base de données).
        /// </summary>
        int Id { get; }
        /// <summary>
        /// Obtient le code interne de l'objet lié à l'édition.
        /// </summary>
        string CodeExterne { get; }
        /// <summary>
        /// Obtient le code du modèle de lettre utilisé.
        /// </summary>
        int CodeModele { get; }
        /// <summary>
        /// Obtient le modèle correspondant.
        /// </summary>
        BaseModeleEdition Modele { get; }
        string ModeleTitre { get; }
        /// <summary>
        /// Obtient ou définit le type d'édition effectuée.
        /// </summary>
        ModeEdition TypeEdition { get; set; }
        string LibelleTypeEdition { get; }
        /// <summary>
        /// Obtient ou définit le lien en base de données avec l'objet correspondant.
        /// </summary>
        BaseEditLinkedObject ExternalLink { get; set; }
        /// <summary>
        /// Indicates whether a concrete follow-up row backs the rank-related members of this view.
        /// </summary>
        bool IsDefinedSuivi { get; }
        /// <summary>
        /// Obtient le numéro de relance (initiale en valant 0 par défaut).
        /// </summary>
        byte Rang { get; }
        /// <summary>
        /// Obtient la date et heure de l'édition.
        /// </summary>
        DateTime DateHeureEdition { get; }
        bool SuiviReponse { get; }
        string CodeReponse { get; set; }
        DateTime DateReponse { get; set; }
        string LibelleRelance { get; }
        string LibelleSuivi { get; }
        /// <summary>
        /// Obtient un booléen indiquant si ce suivi est le dernier rang connu.
        /// </summary>
        bool EstDernierRang { get; }
        /// <summary>
        /// Obtient la valeur maximum du rang pour cette édition.
        /// </summary>
        byte RangMaximum { get; }
        /// <summary>
        /// Enregistre la réponse obtenue dans cette relance et met à jour la date du jour de la réponse.
        /// </summary>
        /// <param name="reponse">Le code de réponse à enregistrer.</param>
        void EnregistreReponse(string reponse);
        /// <summary>
        /// Pour cette édition de courrier ou relance, indique que l'édition n'a plus d'autre relance valable. Supprime donc les suivis inutiles s'il y a lieu.
        /// </summary>
        void AnnulerRelanceReponseEdition();
    }

    /// <summary>
    /// Implemented by editions that can load all pending records at once. maxRecords caps the query
    /// size.
    /// </summary>
    public interface IEditionMasse
    {
        /// <summary>
        /// Recherche les données pour l'édition par masse.
        /// </summary>
        /// <param name="maxRecords">Le nombre maximum d'enregistrements à renvoyer.</param>
        void RechercheEditMasse(int maxRecords);
    }

    /// <summary>
    /// Implemented by editions where the user adds or removes individual entities to print.
    /// </summary>
    public interface IEditionPonctuelle<TEntity> where TEntity : BaseEntity
    {
        /// <summary>
        /// Ajoute l'élément en mode d'édition ponctuelle.
        /// </summary>
        /// <param name="entity">L'élément à ajouter.</param>
        void AjouterElement(TEntity entity);
        /// <summary>
        /// Retire l'élément en mode d'édition ponctuelle.
        /// </summary>
        /// <param name="entity">L'élément à retirer.</param>
        void SupprimerElement(TEntity entity);
    }

    /// <summary>
    /// Implemented by editions that can send reminders. Only entries whose last edition is at least
    /// nbJoursDernierEnvoi days old are candidates.
    /// </summary>
    public interface IEditionRelance
    {
        /// <summary>
        /// Recherche les données pour l'édition des relances.
        /// </summary>
        /// <param name="maxRecords">Le nombre maximum d'enregistrements à renvoyer.</param>
        /// <param name="nbJoursDernierEnvoi">Le nombre de jours qui ont dû s'écouler depuis la dernière édition.</param>
        void RechercheRelance(int maxRecords, int nbJoursDernierEnvoi);
        /// <summary>
        /// Ajoute l'élément en mode d'édition ponctuelle.
        /// </summary>
        /// <param name="edit">L'élément à ajouter.</param>
        void AjouterElementRelance(BaseEditHisto edit);
        /// <summary>
        /// Retire l'élément en mode d'édition ponctuelle.
        /// </summary>
        /// <param name="edit">L'élément à retirer.</param>
        void SupprimerElementRelance(BaseEditHisto edit);
    }

    /// <summary>
    /// Implemented by editions that track recipients' responses to letters.
    /// </summary>
    public interface ISuiviReponse
    {
        /// <summary>
        /// Enregistre un code de réponse en rapport avec un objet d'édition.
        /// </summary>
        /// <param name="codeReponse">Le code de réponse à enregistrer.</param>
        void EnregistreReponse(string codeReponse);
        /// <summary>
        /// Recherche les non réponses pour une réponse positive éventuelle.
        /// </summary>
        void RechercheNonReponse(Departement dept);
    }

    /// <summary>
    /// Définit si le processus d'édit gère l'ensemble des enregistrements disponibles ou seulement ceux sélectionnés.
    /// </summary>
    public enum ModeEdition
    {
        /// <summary>
        /// Représente non défini, il s'agit de la valeur par défaut.
        /// </summary>
        NonDefini,
        /// <summary>
        /// Tous les enregistrements sont concerné. Ce mode d'édition permet de récupérer les données pour le processus en une seule requête.
        /// </summary>
        Masse,
        /// <summary>
        /// Seuls les enregistrements qui seront sélectionnés sont concernés. Ce mode d'édition permet de récupérer les données au fur et à mesure du processus.
        /// </summary>
        Ponctuelle
    }
    /// <summary>
    /// Représente un type de document associé à un modèle d'édition.
    /// </summary>
    public enum DocumentType
    {
        /// <summary>
        /// Default value; a model must not keep it.
        /// </summary>
        NonDefini,
        WordDocument,
        EtatDotNet,
    }
    /// <summary>
    /// Représente le type d'édition lors de l'utilisation d'Etats .NET comme modèle. Cette valeur est passée comme valeur de l'enregistrement CB_MODELEETAT.ETAT_EDITTYPE.
    /// </summary>
    public enum EtatPrintType
    {
        /// <summary>
        /// Représente non défini, il s'agit de la valeur par défaut.
        /// </summary>
        NonDefini,
        /// <summary>
        /// Edition de type classique GDI et GDI+.
        /// </summary>
        Gdi,
        /// <summary>
        /// Edition de type Pdf (utilise la librairie PdfSharp).
        /// </summary>
        Pdf
    }
    /// <summary>
    /// Représente l'état des documents enregistrés durant l'impression d'une édition.
    /// </summary>
    public enum DocumentState
    {
        /// <summary>
        /// Error représente une entrée d'édition qui ne contient pas d'information valide.
        /// </summary>
        Error,
        /// <summary>
        /// Closed indique que le traitement est complet pour ce document. Soit il a été écrit en fichier, soit il a été envoyé à une imprimante, soit on en a disposé.
        /// </summary>
        Closed,
        /// <summary>
        /// WaitingData représente une entrée d'édition qui ne contient pas de suivi détaillé mais qui n'en nécessite pas.
        /// </summary>
        WaitingData,
        /// <summary>
        /// PrintReady représente une entrée d'édition qui contient l'information minimale valide pour l'édition.
        /// </summary>
        PrintReady,
        /// <summary>
        /// Printed représente une entrée d'édition correspondant à une édition déjà effectuée pour laquelle un suivi peut prendre place.
        /// </summary>
        Printed,
        /// <summary>
        /// Bypass (désactivé) représente une entrée d'édition qui ne contient pas de suivi détaillé. Plutôt que de devoir être traitée normalement, elle est simplement désactivée (bypass). En conséquence, elle passe en Closed automatiquement, comme pour annuler son édition.
        /// </summary>
        BypassPrint,
        /// <summary>
        /// PrintBypassed pour un suivi d'une édition réponse et un numéro de relance de suivi, indique que l'édition a effectivement été évitée et que la relance n'a pas eu à suivre. On la compte dans le nombre « désactivé », au même titre que si on avait désactivé un courrier.
        /// </summary>
        PrintBypassed
    }
    /// <summary>
    /// Détermine quels publipostages doivent être imprimés ou mis en suivi lors de l'impression.
    /// </summary>
    public enum ModeImpression
    {
        /// <summary>
        /// Default value, meaning no print mode has been chosen yet.
        /// </summary>
        NonDéfini,
        /// <summary>
        /// Imprime uniquement le courrier initial.
        /// </summary>
        CourrierInitial,
        /// <summary>
        /// Imprime uniquement les relances.
        /// </summary>
        RelanceCourrier
    }
    /// <summary>
    /// Définit les types d'édition qui sont supportés pour la compostion de document.
    /// </summary>
    public enum ModeEditionDocument
    {
        /// <summary>
        /// Default value, meaning the composition mode is not set.
        /// </summary>
        NonDefini,
        /// <summary>
        /// Edition d'un courrier ou d'une relance.
        /// </summary>
        EditInitiale,
        /// <summary>
        /// Réedition d'un courrier ou d'une relance.
        /// </summary>
        ReeditionEditInitiale,
        /// <summary>
        /// Edition d'une relance (pour un document donné).
        /// </summary>
        Relance,
        /// <summary>
        /// Réedition d'une relance.
        /// </summary>
        ReeditionRelance,
    }
    /// <summary>
    /// Définit le type de traitement qui doit être effectué sur un document ou pour un publipostage.
    /// </summary>
    public enum ModeTraitementEtat
    {
        /// <summary>
        /// Représente non défini.
        /// </summary>
        NonDefini,
        /// <summary>
        /// Représente un document traité unitairement : un document séparé est généré pour tous les enregistrements à éditer, et ce, quel que soit le nombre d'enregistrement composant le document.
        /// </summary>
        Unitaire,
        /// <summary>
        /// Représente de multiples enregistrements devant se retrouver dans le même fichier de sortie.
        /// </summary>
        Multiples
    }
    /// <summary>
    /// Définit les numéros de modèle attendus pour l'édition des courriers/lettres.
    /// </summary>
    public enum NumeroModeleDocument
    {
        /// <summary>
        /// Default value. Modele1 to Modele9 take ordinal values 1 to 9, so the number matches the
        /// enum value.
        /// </summary>
        NonDefini,
        Modele1,
        Modele2,
        Modele3,
        Modele4,
        Modele5,
        Modele6,
        Modele7,
        Modele8,
        Modele9
    }
    /// <summary>
    /// Définit le comportement de l'application par rapport aux documents en suivi. Cette valeur est utilisée pour les modèles que l'on souhaite toujours voir en mode de suivi ou forcer en suivi (on ne permet pas à l'utilisateur de changer son choix).
    /// </summary>
    public enum SuiviBehaviour
    {
        /// <summary>
        /// L'utilisateur est libre de l'option de suivi.
        /// </summary>
        SelonChoixUtilisateur,
        /// <summary>
        /// On force le passage en non suivi.
        /// </summary>
        ForceFalse,
        /// <summary>
        /// On force le passage en suivi.
        /// </summary>
        ForceTrue
    }
}
