namespace GallaTor.Domain.Entities
{
    /// <summary>
    /// Interface décrivant une adresse simple (utilisés pour les sms, etc..)
    /// </summary>
    public interface ISimpleAdresse
    {
        /// <summary>
        /// Civilité
        /// </summary>
        string Civilite { get; }
        /// <summary>
        /// Nom de la personne
        /// </summary>
        string Nom { get; }
        /// <summary>
        /// Retourne civilité + nom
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
        /// Code postal
        /// </summary>
        string CodePostal { get; }
        /// <summary>
        /// Commune
        /// </summary>
        string Commune { get; }
        /// <summary>
        /// Code postal + commune
        /// </summary>
        string CodePostalCommuneComplet { get; }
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
        /// Adresse sur une ligne
        /// </summary>
        string AdresseCompleteFormatted { get; }
        /// <summary>
        /// Adresse, téléphone et fax sur une ligne
        /// </summary>
        string AdresseCompleteTelFaxFormatted { get; }

        /// <summary>
        /// Nom de la source de l'adresse si différent
        /// </summary>
        string NomContact { get; }

        /// <summary>
        /// Lance une comparaison entre les deux adresses
        /// </summary>
        /// <param name="otherAdresse">Autre adresse</param>
        /// <returns>Renvoi true si les deux adresses sont égales</returns>
        bool CompareAdresse(ISimpleAdresse otherAdresse);

        /// <summary>
        /// Converti cette adresse en <see cref="IAdresse"/>
        /// </summary>
        IAdresse ToAdresse();

        /// <summary>
        /// Converti cette adresse en <see cref="IAdresse"/>
        /// </summary>
        /// <param name="pays">Pays à ajouter</param>
        IAdresse ToAdresse(string pays);
    }
}
