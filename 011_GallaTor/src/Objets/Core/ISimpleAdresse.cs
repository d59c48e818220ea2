namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Représente une adresse simplifiée
    /// </summary>
    public interface ISimpleAdresse
    {
        /// <summary>
        /// Permet de comparer cette adresse avec un autre adresse adresse
        /// </summary>
        bool CompareAdresse(ISimpleAdresse otherAdresse);

        // *** 2.7.0 / backcompatibility
        /// <summary>
        /// Retourne les informations de cette adresse sous forme d'une adresse complete
        /// </summary>
        Adresse ToAdresse();

        // *** 2.7.0 / backcompatibility
        /// <summary>
        /// Retourne les informations de cette adresse sous forme d'une adresse complete. L'implémentation peut remplacer le pays de cet objet par le pays donné en argument
        /// </summary>
        /// <param name="pays">Nom du pays</param>
        Adresse ToAdresse(string pays);




        /// <summary>
        /// Identité
        /// </summary>
        string Civilite { get; }

        /// <summary>
        /// Nom
        /// </summary>
        string Nom { get; }

        /// <summary>
        /// The documented limits below fit together: CodePostalCommuneComplet's 48 is CodePostal's
        /// 7, plus one separator, plus Commune's 40.
        /// </summary>
        string NomComplet { get; }

        /// <summary>
        /// Permet d'écrire librement une *1ère ligne adresse* complémentaire (ex: boite à lettre / résidence - bat B2
        /// </summary>
        string Adresse1 { get; }

        /// <summary>
        /// Permet d'écrire librement une *2ème ligne adresse* complémentaire (ex: 23 rue des coquelicots). *** FormatText *4x50***
        /// </summary>
        string Adresse2 { get; }

        /// <summary>
        /// Code Postal. *** FormatText Long Max = 7 ***
        /// </summary>
        string CodePostal { get; }

        /// <summary>
        /// Ville. *** FormatText Long Max = 40 ***
        /// </summary>
        string Commune { get; }

        /// <summary>
        /// Retourne la concaténation du couple Code Postal + Commune. *** FormatText Long Max = 48 ***
        /// </summary>
        string CodePostalCommuneComplet { get; }

        /// <summary>
        /// Telephone 1. *** FormatText Long Max = 50 > Affichage = 15 ***
        /// </summary>
        string Telephone1 { get; }

        /// <summary>
        /// Retourne l'affichage de Telephone 1 dans un affichage réduit, adapté. *** FormatText Long Max = 50 > Affichage = 15 ***
        /// </summary>
        string Telephone1Formatted { get; }

        /// <summary>
        /// Telephone 2. *** FormatText Long Max = 50 > Affichage = 15 ***
        /// </summary>
        string Telephone2 { get; }

        /// <summary>
        /// Retourne l'affichage de Telephone 2 dans un affichage réduit, adapté. *** FormatText Long Max = 50 > Affichage = 15 ***
        /// </summary>
        string Telephone2Formatted { get; }

        /// <summary>
        /// Fax. *** FormatText Long Max = 50 > Affichage = 15 ***
        /// </summary>
        string Fax { get; }

        /// <summary>
        /// Retourne l'affichage du Fax dans un affichage réduit, adapté. *** FormatText Long Max = 50 > Affichage = 15 ***
        /// </summary>
        string FaxFormatted { get; }

        /// <summary>
        /// Adresse email. *** FormatText Long Max = 50 > Affichage = 50 ***
        /// </summary>
        string Mail { get; }

        /// <summary>
        /// Cumul concaténé de la Ligne 1, Ligne 2, CodePostal + $Ville
        /// </summary>
        string AdresseCompleteFormatted { get; }

        /// <summary>
        /// Cumul concaténé de l'adresse, de ses informations complémentaires (si existantes) + Téléphone 1
        /// </summary>
        string AdresseCompleteTelFaxFormatted { get; }

        /// <summary>
        /// Retourne le nom du contact de l'adresse
        /// </summary>
        string NomContact { get; }
    }
}
