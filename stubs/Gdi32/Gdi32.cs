// Stand-in: GetDeviceCaps of the Windows GDI (gdi32.dll), which Mono's libgdiplus does not export. Only the
// screen sizes the project asks for, read from the primary screen of Windows Forms (X11 under Mono), where the
// desktop is not scaled: the physical and the logical sizes are the same.
using System.Windows.Forms;

namespace Gdi32;

public static class NativeMethods
{
    private const int HORZRES = 8;
    private const int VERTRES = 10;
    private const int DESKTOPVERTRES = 117;
    private const int DESKTOPHORZRES = 118;

    public static int GetDeviceCaps(IntPtr hdc, int nIndex) => nIndex switch
    {
        HORZRES or DESKTOPHORZRES => Screen.PrimaryScreen.Bounds.Width,
        VERTRES or DESKTOPVERTRES => Screen.PrimaryScreen.Bounds.Height,
        _ => throw new NotSupportedException("GetDeviceCaps " + nIndex)
    };
}
