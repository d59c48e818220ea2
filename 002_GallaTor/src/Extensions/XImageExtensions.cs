/*
 * Turns a GDI+ Image into a PdfSharp XImage by writing it to a stream and loading that stream;
 * null throws ArgumentNullException.
 */
using System;
using System.Drawing;
using PdfSharp.Drawing;

namespace GallaTor.Extensions
{
    internal static class XImageExtensions
    {
        public static XImage ToXImage(this Image img)
        {
            if (img is null)
            {
                throw new ArgumentNullException("img");
            }
            return XImage.FromStream(img.ToStream());
        }
    }
}
