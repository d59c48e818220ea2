namespace GallaTor.Domain.Entities
{
    /// <summary>
    /// Interface décrivant toutes les adresses
    /// </summary>
    public interface IAdresse
    {
        /// <summary>
        /// Destinataire 1
        /// </summary>
        string Destinataire1 { get; }

        /// <summary>
        /// Destinataire 2
        /// </summary>
        string Destinataire2 { get; }

        /// <summary>
        /// Complément d'adresse
        /// </summary>
        string ComplementAdresse { get; }

        /// <summary>
        /// VOie de l'adresse
        /// </summary>
        string AdresseVoie { get; }

        /// <summary>
        /// Distribution spéciale (région, etc...)
        /// </summary>
        string DistributionSpeciale { get; }

        /// <summary>
        /// Code postal
        /// </summary>
        string CodePostal { get; }

        /// <summary>
        /// Commune
        /// </summary>
        string Commune { get; }

        /// <summary>
        /// Code postal et commune formaté sur une ligne
        /// </summary>
        string CodePostalCommune { get; }

        /// <summary>
        /// Pays
        /// </summary>
        string Pays { get; }

        /// <summary>
        /// Numéro de téléphone 1
        /// </summary>
        string Telephone1 { get; }

        /// <summary>
        /// Numéro de téléphone 1 formaté
        /// </summary>
        string Telephone1Formatted { get; }

        /// <summary>
        /// Numéro de téléphone 2
        /// </summary>
        string Telephone2 { get; }

        /// <summary>
        /// Numéro de téléphone 2 formaté
        /// </summary>
        string Telephone2Formatted { get; }
        /// <summary>
        /// Numéro de fax
        /// </summary>
        string Fax { get; }

        /// <summary>
        /// Numéro de fax formaté
        /// </summary>
        string FaxFormatted { get; }

        /// <summary>
        /// E-mail
        /// </summary>
        string Mail { get; }

        /// <summary>
        /// Adresse seule formatée
        /// </summary>
        string AdresseSeuleFormatted { get; }

        /// <summary>
        /// Adresse complète formatée
        /// </summary>
        string AdresseCompleteFormatted { get; }

        /// <summary>
        /// Adresse complète avec le pays formatée
        /// </summary>
        string AdresseCompleteAvecPaysFormatted { get; }

        /// <summary>
        /// Adresse complète, téléphone et fax formatés
        /// </summary>
        string AdresseCompleteTelFaxFormatted { get; }

        /// <summary>
        /// Adresse complète avec le pays, téléphone et fax formatés
        /// </summary>
        string AdresseCompleteAvecPaysTelFaxFormatted { get; }

        /// <summary>
        /// Nom de la source de l'adresse si différent
        /// </summary>
        string NomContact { get; }

        /// <summary>
        /// Numéros de téléphone formatés
        /// </summary>
        string TelephonesFormatted { get; }

        /// <summary>
        /// Numéros de téléphone et fax formatés
        /// </summary>
        string TelephonesFaxFormatted { get; }
        
        /// <summary>
        /// Lance une comparaison entre les deux adresses
        /// </summary>
        /// <param name="otherAdresse">Autre adresse</param>
        /// <returns>Renvoi true si les deux adresses sont égales</returns>
        bool CompareAdresse(IAdresse otherAdresse);
    }
}
