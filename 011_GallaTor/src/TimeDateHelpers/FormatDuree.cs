namespace GallaTor.TimeDateHelpers
{
    /// <summary>
    /// Formats possibles d'une représentation textuelle d'une durée
    /// </summary>
    public enum FormatDuree
    {
        NonDefini = 0,
        /// <summary>
        /// MM:SS
        /// </summary>
        MinuteSeconde = 1,
        /// <summary>
        /// HH:MM:SS
        /// </summary>
        HeureMinuteSeconde = 2,
        /// <summary>
        /// j HH:MM:SS (j au pluriel si &gt; 1)
        /// </summary>
        JourHeureMinuteSeconde = 3,
        /// <summary>
        /// HH:MM
        /// </summary>
        HeureMinute = 4,
        /// <summary>
        /// j HH:MM (j au pluriel si &gt; 1)
        /// </summary>
        JourHeureMinute = 5
    }
}
