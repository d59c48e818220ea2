namespace GallaTor.TimeDateHelpers
{
    /// <summary>
    /// Formats possibles d'une représentation textuelle d'un mois et son année
    /// </summary>
    public enum FormatMois
    {
        /// <summary>
        /// Format standard (mois long, année long 4 caractères)
        /// </summary>
        ParDefaut = 0,
        /// <summary>
        /// mois long, année longue (ex. janvier 2010)
        /// </summary>
        MoisLongAnneeLong = 1,
        /// <summary>
        /// mois abregé, année longue (ex. janv. 2010)
        /// </summary>
        MoisAbregeAnneeLong = 2,
        /// <summary>
        /// mois long, année courte
        /// </summary>
        MoisLongAnneeCourt = 3,
        /// <summary>
        /// mois abregé, année courte
        /// </summary>
        MoisAbregeAnneeCourt = 4
    }
}
