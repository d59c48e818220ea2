using System;

namespace GallaTor.TimeDateHelpers
{
    /// <summary>
    /// Type de calendrier (pour les dates fériées en France)
    /// </summary>
    public enum TypeCalendrier
    {
        NonDefini = 0,
        /// <summary>
        /// Alsace Moselle
        /// </summary>
        FranceAlsaceMoselle = 1,
        /// <summary>
        /// Le reste de la France
        /// </summary>
        FranceHorsAlsaceMoselle = 2,
        None = NonDefini,
        FrenchFrance = 3,
        HebrewIsrael = 4
    }
}
