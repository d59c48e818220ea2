namespace GallaTor.Domain.Models
{
    /// <summary>
    /// Interface portant une adresse complète (hors adressage électronique) sous forme exposée, avec ses méthodes nées de son implémentation
    /// </summary>
    /// <seealso cref="IBaseAdresse" />
    public interface IAdresse : IBaseAdresse
    {
        /// <summary>
        /// Téléphone 1
        /// </summary>
        string Telephone1 { get; }
        /// <summary>
        /// Téléphone 1 formatté
        /// </summary>
        string Telephone1Formatted { get; }
        /// <summary>
        /// Téléphone 2
        /// </summary>
        string Telephone2 { get; }
        /// <summary>
        /// Téléphone 2 formatté
        /// </summary>
        string Telephone2Formatted { get; }
        /// <summary>
        /// Fax
        /// </summary>
        string Fax { get; }
        /// <summary>
        /// Fax formatté
        /// </summary>
        string FaxFormatted { get; }

        /// <summary>
        /// Adresse électronique
        /// </summary>
        string Mail { get; }

        /// <summary>
        /// Adresse complète formatée avec le tél et le fax inclus
        /// </summary>
        string AdresseCompleteTelFaxFormatted { get; }

        /// <summary>
        /// Adresse complète formatée avec le tél, le fax et le pays inclus
        /// </summary>
        string AdresseCompleteAvecPaysTelFaxFormatted { get; }

        /// <summary>
        /// Nom du contact pour cette adresse
        /// </summary>
        string NomContact { get; }

        /// <summary>
        /// Concaténation des 2 téléphones, formatés.
        /// </summary>
        string TelephonesFormatted { get; }

        /// <summary>
        /// Concaténation des 2 téléphones formatés et du fax formaté.
        /// </summary>
        string TelephonesFaxFormatted { get; }
    }
}
