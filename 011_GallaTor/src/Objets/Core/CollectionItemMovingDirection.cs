/*
 * Direction as a signed offset, -1, 0 or +1, usable as an index step.
 */
namespace GallaTor.Objets.Core
{
    public enum CollectionItemMovingDirection
    {
        Previous = -1,
        NoChange = 0,
        Next = 1
    }
}
