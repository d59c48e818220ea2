/*
 * Logging sink choice with implicit values: Console is zero and Debug is one.
 */
namespace GallaTor.Serilog
{
    public enum SerilogSinks
    {
        Console,
        Debug
    }
}
