/*
 * Read-only postal address contract: recipient lines, street, postal code, commune and country
 * parts, plus three formatted renderings of increasing completeness.
 */
namespace GallaTor.Domain.Models
{
    /// <summary>
    /// Définit une adresse sous une forme exposée
    /// </summary>
    public interface IBaseAdresse
    {
        string Destinataire1 { get; }

        string Destinataire2 { get; }

        string ComplementAdresse { get; }

        string AdresseVoie { get; }

        string DistributionSpeciale { get; }

        string CodePostal { get; }

        string Commune { get; }

        string CodePostalCommune { get; }

        string Pays { get; }

        string AdresseSeuleFormatted { get; }

        string AdresseCompleteFormatted { get; }

        string AdresseCompleteAvecPaysFormatted { get; }

        /// <summary>
        /// Takes any IBaseAdresse, so two different implementations can be compared.
        /// </summary>
        bool CompareAdresse(IBaseAdresse otherAdresse);
    }
}
