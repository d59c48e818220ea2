/*
 * Month names valued 1 to 12 starting from Janvier, with NonDefini as 0.
 */
namespace GallaTor.Objets.References
{
    public enum NomMois
    {
        NonDefini = 0,
        Janvier,
        Fevrier,
        Mars,
        Avril,
        Mai,
        Juin,
        Juillet,
        Aout,
        Septembre,
        Octobre,
        Novembre,
        Decembre
    }
}
