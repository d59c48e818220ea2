/*
 * Which time units a formatted duration shows, from minutes-seconds up to days-hours-minutes.
 */
namespace GallaTor.Objets.References
{
    public enum FormatDuree
    {
        NonDefini,
        MinuteSeconde,
        HeureMinuteSeconde,
        JourHeureMinuteSeconde,
        HeureMinute,
        JourHeureMinute
    }
}
