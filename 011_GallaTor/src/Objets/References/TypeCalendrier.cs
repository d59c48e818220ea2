namespace GallaTor.Objets.References
{
    /// <summary>
    /// Liste des calendriers supportés par le programme
    /// </summary>
    public enum TypeCalendrier
    {
        /// <summary>
        /// 0 means no calendar chosen; the two France values differ on Alsace-Moselle.
        /// </summary>
        NonDefini = 0,
        FranceAlsaceMoselle,
        FranceHorsAlsaceMoselle,
        None = NonDefini,
        NONE = NonDefini,
        Gregorien = 3,
        Republicain,
        Hijri
    }
}
