namespace GallaTor.Domain.Models
{
    /// <summary>
    /// Interface de base pour un montant immuable (avec opérations de composition)
    /// </summary>
    public interface IBaseMontant
    {
        /// <summary>
        /// Montant HT
        /// </summary>
        decimal HT { get; }

        /// <summary>
        /// Montant de TVA
        /// </summary>
        decimal Tva { get; }

        /// <summary>
        /// Montant TTC
        /// </summary>
        decimal Ttc { get; }

        /// <summary>
        /// Ajoute le montant à celui courant (avec vérification de la cohérence des devises)
        /// </summary>
        /// <param name="montant"></param>
        void Add(IBaseMontant montant);

        /// <summary>
        /// Soustrait le montant à celui courant (avec vérification de la cohérence des devises
        /// </summary>
        /// <param name="montant"></param>
        void Subtract(IBaseMontant montant);

        /// <summary>
        /// A utiliser avec précaution, applique la TVA en écrasant la montant courant
        /// </summary>
        /// <param name="txTva"></param>
        void AppliqueTva(decimal txTva);
    }
}
