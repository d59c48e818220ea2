/*
 * Records whether a data object is unchanged, newly added, modified or deleted.
 */
namespace GallaTor.Data.Common
{
    public enum DataObjectState
    {
        Unchanged,
        Added,
        Modified,
        Deleted
    }
}
