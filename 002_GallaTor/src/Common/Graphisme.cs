/*
 * Converts GDI+ pixel measurements into points (1/72 inch) at a given resolution in dots per inch.
 * Every overload ends in the float formula at the top. The int overload rounds, so Point,
 * Rectangle and Size results are whole points, while the F variants keep fractions. Single values
 * come back as new structs. The array overloads instead overwrite each element of the array passed
 * in and return that same array. The point, size and rectangle extensions call these before
 * building their PdfSharp values.
 */
using System.Drawing;
using GallaTor.Extensions;

namespace GallaTor.Common
{
    public static class Graphisme
    {
        /// <summary>
        /// Pixels divided by dots per inch gives inches, and times 72 gives points: 96 px at 96 dpi
        /// is 72 pt, and at 300 dpi it is 23.04 pt. A zero resolution yields infinity, or NaN for a
        /// zero value, rather than throwing.
        /// </summary>
        private static float ConvertPixelToPoints(float value, float dpiResolution)
        {
            return value / dpiResolution * 72f;
        }
        private static int ConvertPixelToPoints(int value, float dpiResolution)
        {
            // Convert.ToInt32 rounds to nearest and sends exact halves to the even neighbour: 4 px
            // at 64 dpi gives 4.5 and becomes 4. Infinity or NaN from a zero resolution throws
            // OverflowException.
            return System.Convert.ToInt32(ConvertPixelToPoints(value.ToSingle(), dpiResolution));
        }
        public static Point ConvertPixelToPoints(Point value, float dpiResolution)
        {
            Point pt = new Point();
            pt.X = ConvertPixelToPoints(value.X, dpiResolution);
            pt.Y = ConvertPixelToPoints(value.Y, dpiResolution);
            return pt;
        }
        public static PointF ConvertPixelToPoints(PointF value, float dpiResolution)
        {
            PointF pt = new PointF();
            pt.X = ConvertPixelToPoints(value.X, dpiResolution);
            pt.Y = ConvertPixelToPoints(value.Y, dpiResolution);
            return pt;
        }
        /// <summary>
        /// Origin and extent are rounded separately, so edges can drift. X 4 and Width 4 at 64 dpi
        /// both give 4.5 and become 4, putting the right edge at 8, while the pixel edge 8 converts
        /// to 9.
        /// </summary>
        public static Rectangle ConvertPixelToPoints(Rectangle value, float dpiResolution)
        {
            Rectangle rc = new Rectangle();
            rc.X = ConvertPixelToPoints(value.X, dpiResolution);
            rc.Y = ConvertPixelToPoints(value.Y, dpiResolution);
            rc.Width = ConvertPixelToPoints(value.Width, dpiResolution);
            rc.Height = ConvertPixelToPoints(value.Height, dpiResolution);
            return rc;
        }
        public static RectangleF ConvertPixelToPoints(RectangleF value, float dpiResolution)
        {
            RectangleF rc = new RectangleF();
            rc.X = ConvertPixelToPoints(value.X, dpiResolution);
            rc.Y = ConvertPixelToPoints(value.Y, dpiResolution);
            rc.Width = ConvertPixelToPoints(value.Width, dpiResolution);
            rc.Height = ConvertPixelToPoints(value.Height, dpiResolution);
            return rc;
        }
        public static Size ConvertPixelToPoints(Size value, float dpiResolution)
        {
            Size sz = new Size();
            sz.Width = ConvertPixelToPoints(value.Width, dpiResolution);
            sz.Height = ConvertPixelToPoints(value.Height, dpiResolution);
            return sz;
        }
        public static SizeF ConvertPixelToPoints(SizeF value, float dpiResolution)
        {
            SizeF sz = new SizeF();
            sz.Width = ConvertPixelToPoints(value.Width, dpiResolution);
            sz.Height = ConvertPixelToPoints(value.Height, dpiResolution);
            return sz;
        }
        /// <summary>
        /// Works in place: the caller's pixel values are overwritten and the same instance is
        /// returned. An empty array comes back unchanged, and null throws ArgumentNullException.
        /// </summary>
        public static Point[] ConvertPixelToPoints(Point[] value, float dpiResolution)
        {
            if (value is null)
            {
                throw new System.ArgumentNullException("value");
            }
            var loopTo = value.Length - 1;
            for (int i = 0; i <= loopTo; i++)
            {
                // Point is a struct, so the element is copied out, changed and written back;
                // changing pt alone would leave the array unchanged.
                Point pt = value[i];
                pt.X = ConvertPixelToPoints(pt.X, dpiResolution);
                pt.Y = ConvertPixelToPoints(pt.Y, dpiResolution);
                value[i] = pt;
            }
            return value;
        }
        public static PointF[] ConvertPixelToPoints(PointF[] value, float dpiResolution)
        {
            if (value is null)
            {
                throw new System.ArgumentNullException("value");
            }
            var loopTo = value.Length - 1;
            for (int i = 0; i <= loopTo; i++)
            {
                PointF pt = value[i];
                pt.X = ConvertPixelToPoints(pt.X, dpiResolution);
                pt.Y = ConvertPixelToPoints(pt.Y, dpiResolution);
                value[i] = pt;
            }
            return value;
        }
        public static Rectangle[] ConvertPixelToPoints(Rectangle[] value, float dpiResolution)
        {
            if (value is null)
            {
                throw new System.ArgumentNullException("value");
            }
            var loopTo = value.Length - 1;
            for (int i = 0; i <= loopTo; i++)
            {
                Rectangle rc = value[i];
                rc.X = ConvertPixelToPoints(rc.X, dpiResolution);
                rc.Y = ConvertPixelToPoints(rc.Y, dpiResolution);
                rc.Width = ConvertPixelToPoints(rc.Width, dpiResolution);
                rc.Height = ConvertPixelToPoints(rc.Height, dpiResolution);
                value[i] = rc;
            }
            return value;
        }
        public static RectangleF[] ConvertPixelToPoints(RectangleF[] value, float dpiResolution)
        {
            if (value is null)
            {
                throw new System.ArgumentNullException("value");
            }
            var loopTo = value.Length - 1;
            for (int i = 0; i <= loopTo; i++)
            {
                RectangleF rc = value[i];
                rc.X = ConvertPixelToPoints(rc.X, dpiResolution);
                rc.Y = ConvertPixelToPoints(rc.Y, dpiResolution);
                rc.Width = ConvertPixelToPoints(rc.Width, dpiResolution);
                rc.Height = ConvertPixelToPoints(rc.Height, dpiResolution);
                value[i] = rc;
            }
            return value;
        }
    }
}
