/*
 * Settable address contract built on IAdresse that adds Civilite, Nom, Adresse1 and Adresse2 and
 * makes postal code, commune, phones, fax, mail and contact writable.
 */
using GallaTor.Domain.Models;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Interface de modification de l'adresse simple
    /// </summary>
	public interface IUpdatableSimpleAdresse : IAdresse
    {
        /// <summary>
        /// Civilite, Nom, Adresse1 and Adresse2 have no counterpart in IAdresse; the other members
        /// redeclare inherited getters with a setter.
        /// </summary>
        string Civilite
        {
            get; set;
        }

        string Nom
        {
            get; set;
        }

        string Adresse1
        {
            get; set;
        }

        string Adresse2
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
