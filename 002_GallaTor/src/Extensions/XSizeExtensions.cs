/*
 * Converts sizes between GDI+ and PdfSharp. ToXSize scales pixels to points through Graphisme,
 * rounding for Size but not for SizeF. ToSizeF only narrows doubles to floats, with no unit
 * conversion.
 */
using System.Drawing;
using GallaTor.Common;
using PdfSharp.Drawing;

namespace GallaTor.Extensions
{
    internal static class XSizeExtensions
    {
        public static SizeF ToSizeF(this XSize xs)
        {
            return new SizeF(xs.Width.ToSingle(), xs.Height.ToSingle());
        }
        public static XSize ToXSize(this Size sz, float dpiResolution)
        {
            Size ptPoints = Graphisme.ConvertPixelToPoints(sz, dpiResolution);
            return new XSize(ptPoints.Width, ptPoints.Height);
        }
        public static XSize ToXSize(this SizeF sz, float dpiResolution)
        {
            SizeF ptPoints = Graphisme.ConvertPixelToPoints(sz, dpiResolution);
            return new XSize(ptPoints.Width, ptPoints.Height);
        }
    }
}
