/*
 * Converts a GDI+ brush to a PdfSharp solid brush of the same colour. Only SolidBrush is accepted;
 * any other brush type raises NotSupportedException naming its runtime type.
 */
using System;
using System.Drawing;
using PdfSharp.Drawing;

namespace GallaTor.Extensions
{
    internal static class XSolidBrushExtensions
    {
        public static XSolidBrush ToXSolidBrush(this Brush br)
        {
            if (br is null)
            {
                throw new ArgumentNullException("br");
            }
            else if (br is SolidBrush)
            {
                return new XSolidBrush(((SolidBrush)br).Color.ToXColor());
            }
            else
            {
                throw new NotSupportedException(CB_Extensions.XSolidBrushExtensions_ToXBrush_NotSupportedException.ToFormatInvariant(br.GetType().Name));
            }
        }
    }
}
