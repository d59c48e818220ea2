/*
 * Reads screen dimensions through GDI device capabilities, comparing the logical resolution the
 * application sees with the physical desktop resolution. Each property opens its own desktop
 * Graphics, borrows its device context handle, queries GetDeviceCaps, then releases the handle and
 * disposes the Graphics, so nothing is cached or shared between calls.
 */
using System.Drawing;

using GallaTor.Core;

namespace GallaTor.Config
{
    public static class MonitorInfo
    {
        /// <summary>
        /// Adapté de : http://social.msdn.microsoft.com/Forums/office/en-US/46c47f84-f760-4c7b-913d-d0e3082d25cc/how-to-calculate-bitmap-sizewidth-and-height
        /// </summary>
        public static float ScreenScalingFactor
        {
            get
            {
                // A zero window handle gives a Graphics over the whole desktop, whose device
                // context answers the capability queries below.
                Graphics g = Graphics.FromHwnd(System.IntPtr.Zero);
                System.IntPtr desktop = g.GetHdc();

                int LogicalScreenHeight = SafeNativeMethods.GetDeviceCaps(desktop, (int)DeviceCap.VERTRES);
                int PhysicalScreenHeight = SafeNativeMethods.GetDeviceCaps(desktop, (int)DeviceCap.DESKTOPVERTRES);
                // The handle is released before Dispose because the Graphics stays locked while
                // its HDC is held.
                g.ReleaseHdc(desktop);

                // Physical over logical height gives the scale, e.g. 1200 physical rows over 960
                // logical rows yields 1.25.
                float ScreenScalingFactor = (float)PhysicalScreenHeight / (float)LogicalScreenHeight;

                g.Dispose();

                return ScreenScalingFactor; // 1.25 = 125%
            }
        }


        /// <summary>
        /// Adapté de : http://social.msdn.microsoft.com/Forums/office/en-US/46c47f84-f760-4c7b-913d-d0e3082d25cc/how-to-calculate-bitmap-sizewidth-and-height
        /// </summary>
        public static Size PhysicalScreenSize
        {
            get
            {
                Graphics g = Graphics.FromHwnd(System.IntPtr.Zero);
                System.IntPtr desktop = g.GetHdc();

                // The DESKTOP values report true pixels even when the process sees a scaled-down
                // logical screen.
                int PhysicalScreenWidth = SafeNativeMethods.GetDeviceCaps(desktop, (int)DeviceCap.DESKTOPHORZRES);
                int PhysicalScreenHeight = SafeNativeMethods.GetDeviceCaps(desktop, (int)DeviceCap.DESKTOPVERTRES);
                g.ReleaseHdc(desktop);

                g.Dispose();

                return new Size(PhysicalScreenWidth, PhysicalScreenHeight);
            }
        }


        /// <summary>
        /// Adapté de : http://social.msdn.microsoft.com/Forums/office/en-US/46c47f84-f760-4c7b-913d-d0e3082d25cc/how-to-calculate-bitmap-sizewidth-and-height
        /// </summary>
        public static Size LogicalScreenSize
        {
            get
            {
                Graphics g = Graphics.FromHwnd(System.IntPtr.Zero);
                System.IntPtr desktop = g.GetHdc();

                // HORZRES and VERTRES are the scaled values, which match the physical size only at
                // a factor of 1.
                int LogicalScreenWidth = SafeNativeMethods.GetDeviceCaps(desktop, (int)DeviceCap.HORZRES);
                int LogicalScreenHeight = SafeNativeMethods.GetDeviceCaps(desktop, (int)DeviceCap.VERTRES);
                g.ReleaseHdc(desktop);

                g.Dispose();

                return new Size(LogicalScreenWidth, LogicalScreenHeight);
            }
        }
    }
}
