/*
 * Writable extension of IAdresse: each address part, phone, fax, mail and contact name gains a
 * setter, while the formatted and combined properties stay read-only.
 */
using GallaTor.Domain.Models;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Interface de modification rapide de l'adresse
    /// </summary>
    public interface IUpdatableAdresse : IAdresse
    {
        /// <summary>
        /// Each member here redeclares an inherited read-only property with get and set; one public
        /// property in an implementing class satisfies both declarations.
        /// </summary>
        string Destinataire1
        {
            get; set;
        }

        string Destinataire2
        {
            get; set;
        }

        string ComplementAdresse
        {
            get; set;
        }

        string AdresseVoie
        {
            get; set;
        }

        string DistributionSpeciale
        {
            get; set;
        }

        string CodePostal
        {
            get; set;
        }

        string Commune
        {
            get; set;
        }

        string Pays
        {
            get; set;
        }

        string Telephone1
        {
            get; set;
        }

        string Telephone2
        {
            get; set;
        }

        string Fax
        {
            get; set;
        }

        string Mail
        {
            get; set;
        }

        string NomContact
        {
            get; set;
        }
    }
}
