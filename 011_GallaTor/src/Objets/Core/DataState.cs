/*
 * Change state of an object: unchanged, added, modified or deleted.
 */
namespace GallaTor.Objets.Core
{
    public enum DataState
    {
        Unchanged,
        Added,
        Modified,
        Deleted
    }
}
