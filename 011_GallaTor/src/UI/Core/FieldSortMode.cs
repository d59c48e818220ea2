/*
 * Sort behaviour of a field; NotSortable is zero and thus the default.
 */
namespace GallaTor.UI.Core
{
    public enum FieldSortMode
    {

        NotSortable = 0,
        Automatic = 1,
        Programmatic = 2
    }
}
