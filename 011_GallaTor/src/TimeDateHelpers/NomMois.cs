namespace GallaTor.TimeDateHelpers
{
    /// <summary>
    /// Énumeration des mois de l'année avec la valeur correspondante du numéro de mois
    /// </summary>
    public enum NomMois
    {
        NonDefini = 0,
        /// <summary>
        /// Janvier
        /// </summary>
        Janvier = 1,
        /// <summary>
        /// Fevrier
        /// </summary>
        Fevrier = 2,
        /// <summary>
        /// Mars
        /// </summary>
        Mars = 3,
        /// <summary>
        /// Avril
        /// </summary>
        Avril = 4,
        /// <summary>
        /// Mai
        /// </summary>
        Mai = 5,
        /// <summary>
        /// Juin
        /// </summary>
        Juin = 6,
        /// <summary>
        /// Juillet
        /// </summary>
        Juillet = 7,
        /// <summary>
        /// Aout
        /// </summary>
        Aout = 8,
        /// <summary>
        /// Septembre
        /// </summary>
        Septembre = 9,
        /// <summary>
        /// Octobre
        /// </summary>
        Octobre = 10,
        /// <summary>
        /// Novembre
        /// </summary>
        Novembre = 11,
        /// <summary>
        /// Décembre
        /// </summary>
        Decembre = 12
    }
}
