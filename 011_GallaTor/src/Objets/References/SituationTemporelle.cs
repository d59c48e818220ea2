/*
 * Temporal position: past, present or future, or NonDefini when unset.
 */
namespace GallaTor.Objets.References
{
    public enum SituationTemporelle
    {
        NonDefini,
        Passe,
        Present,
        Futur
    }
}
