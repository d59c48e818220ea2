/*
 * Builds a PdfSharp XPen from a GDI+ Pen, copying colour, dash style, offset and pattern, cap,
 * join, miter limit and width one property at a time. Enumerations are matched value by value, and
 * a GDI+ value with no branch leaves the XPen's default in place.
 */
using System;
using System.Drawing;
using PdfSharp.Drawing;

namespace GallaTor.Extensions
{
    internal static class XPenExtensions
    {
        public static XPen ToXPen(this Pen p)
        {
            if (p is null)
            {
                throw new ArgumentNullException("p");
            }

            XPen pen = new XPen(p.Color.ToXColor());
            if (p.DashStyle == System.Drawing.Drawing2D.DashStyle.Custom)
            {
                pen.DashStyle = XDashStyle.Custom;
            }
            else if (p.DashStyle == System.Drawing.Drawing2D.DashStyle.Dash)
            {
                pen.DashStyle = XDashStyle.Dash;
            }
            else if (p.DashStyle == System.Drawing.Drawing2D.DashStyle.DashDot)
            {
                pen.DashStyle = XDashStyle.DashDot;
            }
            else if (p.DashStyle == System.Drawing.Drawing2D.DashStyle.DashDotDot)
            {
                pen.DashStyle = XDashStyle.DashDotDot;
            }
            else if (p.DashStyle == System.Drawing.Drawing2D.DashStyle.Dot)
            {
                pen.DashStyle = XDashStyle.Dot;
            }
            else if (p.DashStyle == System.Drawing.Drawing2D.DashStyle.Solid)
            {
                pen.DashStyle = XDashStyle.Solid;
            }
            pen.DashOffset = p.DashOffset;
            try
            {
                // Any exception while reading or converting the pattern is swallowed and replaced
                // by an empty pattern, so the pen still converts.
                pen.DashPattern = p.DashPattern.ToDouble();
            }
            catch
            {
                pen.DashPattern = Array.Empty<double>();
            }
            // The cap is taken from DashCap, not StartCap or EndCap. Triangle maps to Square, and
            // any other value keeps the XPen default.
            if (p.DashCap == System.Drawing.Drawing2D.DashCap.Flat)
            {
                pen.LineCap = XLineCap.Flat;
            }
            else if (p.DashCap == System.Drawing.Drawing2D.DashCap.Round)
            {
                pen.LineCap = XLineCap.Round;
            }
            else if (p.DashCap == System.Drawing.Drawing2D.DashCap.Triangle)
            {
                pen.LineCap = XLineCap.Square;
            }
            if (p.LineJoin == System.Drawing.Drawing2D.LineJoin.Bevel)
            {
                pen.LineJoin = XLineJoin.Bevel;
            }
            else if (p.LineJoin == System.Drawing.Drawing2D.LineJoin.Miter | p.LineJoin == System.Drawing.Drawing2D.LineJoin.MiterClipped)
            {
                // Both Miter and MiterClipped arrive here and become a plain miter join.
                pen.LineJoin = XLineJoin.Miter;
            }
            else if (p.LineJoin == System.Drawing.Drawing2D.LineJoin.Round)
            {
                pen.LineJoin = XLineJoin.Round;
            }
            pen.MiterLimit = p.MiterLimit;
            // Width and MiterLimit are copied as plain numbers, with none of the pixel-to-point
            // conversion that the geometry extensions apply.
            pen.Width = p.Width;
            return pen;
        }
    }
}
