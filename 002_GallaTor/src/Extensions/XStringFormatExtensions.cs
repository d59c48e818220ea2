/*
 * Copies only the horizontal and vertical alignment into a new XStringFormat. Each enum is cast by
 * its numeric value, so the Near, Center and Far values must line up in both libraries.
 */
using System;
using System.Drawing;
using PdfSharp.Drawing;

namespace GallaTor.Extensions
{
    internal static class XStringFormatExtensions
    {
        public static XStringFormat ToXStringFormat(this StringFormat strFormat)
        {
            if (strFormat is null)
            {
                throw new ArgumentNullException("strFormat");
            }
#pragma warning disable CA1416
            XStringFormat xsf = new XStringFormat() { Alignment = (XStringAlignment)strFormat.Alignment, LineAlignment = (XLineAlignment)strFormat.LineAlignment };
#pragma warning restore CA1416
            return xsf;
        }
    }
}
