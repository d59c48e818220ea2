namespace GallaTor.Domain.Models
{
    /// <summary>
    /// Adresse simple sans distributeur, ni adressage électronique
    /// </summary>
    public interface ISimpleAdresse
    {
        /// <summary>
        /// Civilité de la personne liée a l'adresse
        /// </summary>
        string Civilite { get; }

        /// <summary>
        /// Nom complet de la personne liée a l'adresse
        /// </summary>
        string Nom { get; }

        /// <summary>
        /// Nom => deprecié
        /// </summary>
        string NomComplet { get; }

        /// <summary>
        /// Adresse 1
        /// </summary>
        string Adresse1 { get; }

        /// <summary>
        /// Adresse 2
        /// </summary>
        string Adresse2 { get; }

        /// <summary>
        /// Code Postal
        /// </summary>
        string CodePostal { get; }

        /// <summary>
        /// Commune
        /// </summary>
        string Commune { get; }

        /// <summary>
        /// Code postal et Commune concaténés
        /// </summary>
        string CodePostalCommuneComplet { get; }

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
        /// Fax au format
        /// </summary>
        string FaxFormatted { get; }

        /// <summary>
        /// Mail
        /// </summary>
        string Mail { get; }

        /// <summary>
        /// => deprecié
        /// </summary>
        string AdresseCompleteFormatted { get; }

        /// <summary>
        /// Adresse complète avec les téléphones
        /// </summary>
        string AdresseCompleteTelFaxFormatted { get; }

        /// <summary>
        /// Nom du contact relatif à cette adresse
        /// </summary>
        string NomContact { get; }

        /// <summary>
        /// Vérifie si les valeurs composant l'adresse sont les mêmes
        /// </summary>
        /// <param name="otherAdresse"></param>
        /// <returns></returns>
        bool CompareAdresse(ISimpleAdresse otherAdresse);

        /// <summary>
        /// Convertit cette SimpleAdresse en Adresse complète (avec pays)
        /// </summary>
        IAdresse ToAdresse();

        /// <summary>
        /// Coonvertit cette SimpleAdresse en Adresse complète en indiquant un pays éventuel
        /// </summary>
        /// <param name="pays"></param>
        /// <returns></returns>
        IAdresse ToAdresse(string pays);
    }
}
