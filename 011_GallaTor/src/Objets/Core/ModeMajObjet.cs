/*
 * Update mode of an object: adding, modifying, or not yet defined.
 */
namespace GallaTor.Objets.Core
{
    public enum ModeMajObjet
    {
        NonDefini,
        Ajout,
        Modification
    }
}
