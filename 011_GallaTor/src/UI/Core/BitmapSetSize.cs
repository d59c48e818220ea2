/*
 * Icon sizes 16 to 96 plus AnySize, numbered from 1, so zero matches no member.
 */
namespace GallaTor.UI.Core
{
    public enum BitmapSetSize
    {
        Icon16 = 1,
        Icon32 = 2,
        Icon48 = 3,
        Icon96 = 4,
        AnySize = 5
    }
}
