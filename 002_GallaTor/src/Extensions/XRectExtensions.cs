/*
 * Converts GDI+ rectangles from pixels to PdfSharp XRect values in points, converting location and
 * size separately through the point and size extensions.
 */
using System;
using System.Drawing;
using GallaTor.Common;
using PdfSharp.Drawing;

namespace GallaTor.Extensions
{
    internal static class XRectExtensions
    {
        /// <summary>
        /// Location and size are each rounded to whole points, so the far edge can end up as much
        /// as one point away from where converting it directly would put it.
        /// </summary>
        public static XRect ToXRect(this Rectangle value, float dpiResolution)
        {
            XRect xr = new XRect();
            xr.Location = value.Location.ToXPoint(dpiResolution);
            xr.Size = value.Size.ToXSize(dpiResolution);
            return xr;
        }
        /// <summary>
        /// No resolution is applied; the implicit Point-to-PointF and Size-to-SizeF conversions
        /// only widen the pixel values.
        /// </summary>
        public static RectangleF ToRectangleF(this Rectangle value)
        {
            return new RectangleF(value.Location, value.Size);
        }
        /// <summary>
        /// Returns a new array without modifying the input, and empty input gives an empty array.
        /// </summary>
        public static XRect[] ToXRectArray(this Rectangle[] value, float dpiResolution)
        {
            if (value is null)
            {
                throw new ArgumentNullException("value");
            }
            System.Collections.Generic.List<XRect> xr = new System.Collections.Generic.List<XRect>();
            var loopTo = value.Length - 1;
            for (int i = 0; i <= loopTo; i++)
            {
                xr.Add(value[i].ToXRect(dpiResolution));
            }
            return xr.ToArray();
        }
        public static XRect ToXRect(this RectangleF value, float dpiResolution)
        {
            XRect xr = new XRect();
            xr.Location = value.Location.ToXPoint(dpiResolution);
            xr.Size = value.Size.ToXSize(dpiResolution);
            return xr;
        }
        public static XRect[] ToXRectArray(this RectangleF[] value, float dpiResolution)
        {
            if (value is null)
            {
                throw new ArgumentNullException("value");
            }
            System.Collections.Generic.List<XRect> xr = new System.Collections.Generic.List<XRect>();
            var loopTo = value.Length - 1;
            for (int i = 0; i <= loopTo; i++)
            {
                xr.Add(value[i].ToXRect(dpiResolution));
            }
            return xr.ToArray();
        }
    }
}
