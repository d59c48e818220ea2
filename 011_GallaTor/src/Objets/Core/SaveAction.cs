/*
 * Persistence operation to perform: insert, update or delete, or NonDefini.
 */
namespace GallaTor.Objets.Core
{
    public enum SaveAction
    {
        NonDefini,
        Insert,
        Update,
        Delete
    }
}
