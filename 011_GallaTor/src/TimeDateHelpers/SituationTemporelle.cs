namespace GallaTor.TimeDateHelpers
{
    /// <summary>
    /// Représente une situation temporelle par rapport à la date actuelle
    /// </summary>
    public enum SituationTemporelle
    {
        NonDefini = 0,
        /// <summary>
        /// Passé : date avant maintenant
        /// </summary>
        Passe = 1,
        /// <summary>
        /// Aujourhd'hui (en terme de date)
        /// </summary>
        Present = 2,
        /// <summary>
        /// Date après maintenant
        /// </summary>
        Futur = 3
    }
}
