/*
 * Month display choice: long or abbreviated month name, with a long or short year.
 */
namespace GallaTor.Objets.References
{
    public enum FormatMois
    {
        ParDefaut,
        MoisLongAnneeLong,
        MoisAbregeAnneeLong,
        MoisLongAnneeCourt,
        MoisAbregeAnneeCourt
    }
}
