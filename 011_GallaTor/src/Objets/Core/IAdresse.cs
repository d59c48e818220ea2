namespace GallaTor.Objets.Core
{
    //T245.
    //Ces interfaces permettent de partager le même code sur toutes les formes d'adresse. J'ai défini mes propres définitions de libellés issues de la norme La Poste
    //et en les reprenant puis en les adaptant à mes propres dossiers genre "conjoint2"

    /// <summary>
    /// Représente une adresse complète
    /// </summary>
    public interface IAdresse
    {
        /// <summary>
        /// Permet de comparer cet adresse avec un autre adresse
        /// </summary>
        bool CompareAdresse(IAdresse otherAdresse);

        /// <summary>
        /// Raw address parts; the Formatted members below are display forms built from them.
        /// </summary>
        string Destinataire1 { get; }
        string Destinataire2 { get; }
        string ComplementAdresse { get; }
        string AdresseVoie { get; }
        string DistributionSpeciale { get; }
        string CodePostal { get; }
        string Commune { get; }
        string CodePostalCommune { get; }
        string Pays { get; }
        string Telephone1 { get; }
        string Telephone1Formatted { get; }
        string Telephone2 { get; }
        string Telephone2Formatted { get; }
        string Fax { get; }
        string FaxFormatted { get; }
        string Mail { get; }

        /// <summary>
        /// Three widening views: address lines, full address, full address with country.
        /// </summary>
        string AdresseSeuleFormatted { get; }
        string AdresseCompleteFormatted { get; }
        string AdresseCompleteAvecPaysFormatted { get; }

        /// <summary>
        /// The full address views again, with telephone and fax appended.
        /// </summary>
        string AdresseCompleteTelFaxFormatted { get; }
        string AdresseCompleteAvecPaysTelFaxFormatted { get; }

        // E14111 : Gestion du métier "Mandataire Administratif" : Nom et Prénom et correspondance pour édition des chèques
        string NomContact { get; }
        /// <summary>
        /// Telephone numbers grouped for display, without and with fax.
        /// </summary>
        string TelephonesFormatted { get; }
        string TelephonesFaxFormatted { get; }
    }
}
