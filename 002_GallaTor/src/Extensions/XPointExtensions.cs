/*
 * Converts GDI+ points from pixels to PdfSharp XPoint values in points through Graphisme, one
 * point at a time or over whole arrays.
 */
using System;
using System.Drawing;
using GallaTor.Common;
using PdfSharp.Drawing;

namespace GallaTor.Extensions
{
    internal static class XPointExtensions
    {
        /// <summary>
        /// Goes through the integer overload, so the result is rounded to whole points before
        /// widening to double: 100 px at 96 dpi gives 75.
        /// </summary>
        public static XPoint ToXPoint(this Point value, float dpiResolution)
        {
            Point ptPoints = Graphisme.ConvertPixelToPoints(value, dpiResolution);
            return new XPoint(ptPoints.X, ptPoints.Y);
        }
        /// <summary>
        /// Plain widening with no resolution applied, so the coordinates stay in pixels.
        /// </summary>
        public static PointF ToPointF(this Point value)
        {
            return new PointF(value.X, value.Y);
        }
        public static XPoint ToXPoint(this PointF value, float dpiResolution)
        {
            PointF ptPoints = Graphisme.ConvertPixelToPoints(value, dpiResolution);
            return new XPoint(ptPoints.X, ptPoints.Y);
        }
        /// <summary>
        /// Fills a new array and leaves the input untouched, unlike Graphisme's array overloads,
        /// which overwrite theirs. Empty input gives an empty result.
        /// </summary>
        public static XPoint[] ToXPointArray(this Point[] value, float dpiResolution)
        {
            if (value is null)
            {
                throw new ArgumentNullException("value");
            }
            System.Collections.Generic.List<XPoint> xPts = new System.Collections.Generic.List<XPoint>();
            var loopTo = value.Length - 1;
            for (int i = 0; i <= loopTo; i++)
            {
                xPts.Add(value[i].ToXPoint(dpiResolution));
            }
            return xPts.ToArray();
        }
        public static XPoint[] ToXPointArray(this PointF[] value, float dpiResolution)
        {
            if (value is null)
            {
                throw new ArgumentNullException("value");
            }
            System.Collections.Generic.List<XPoint> xPts = new System.Collections.Generic.List<XPoint>();
            var loopTo = value.Length - 1;
            for (int i = 0; i <= loopTo; i++)
            {
                xPts.Add(value[i].ToXPoint(dpiResolution));
            }
            return xPts.ToArray();
        }
    }
}
