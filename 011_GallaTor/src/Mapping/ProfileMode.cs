/*
 * Mapping direction of a profile; TwoWay is zero and thus the default.
 */
namespace GallaTor.Mapping
{
    public enum ProfileMode
    {
        TwoWay = 0,

        MapOnly = 1,

        MapBackOnly = 2
    }
}
