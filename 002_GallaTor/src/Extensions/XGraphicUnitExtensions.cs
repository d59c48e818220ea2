/*
 * Maps a GDI+ GraphicsUnit to the PdfSharp unit for the three units both share: inch, millimetre
 * and point. Every other unit throws NotSupportedException, with a message built from a resource
 * format string and the unit's name.
 */
using System;
using System.Drawing;
using PdfSharp.Drawing;

namespace GallaTor.Extensions
{
    internal static class XGraphicUnitExtensions
    {
        public static XGraphicsUnit ToXGraphicUnit(this GraphicsUnit gdiUnit)
        {
            switch (gdiUnit)
            {
                case GraphicsUnit.Display:
                    {
                        throw new NotSupportedException(CB_Extensions.XGraphicUnitExtensions_ToXGraphicUnit_NotSupportedException.ToFormatInvariant("Display"));
                    }
                case GraphicsUnit.Document:
                    {
                        throw new NotSupportedException(CB_Extensions.XGraphicUnitExtensions_ToXGraphicUnit_NotSupportedException.ToFormatInvariant("Document"));
                    }
                case GraphicsUnit.Inch:
                    {
                        return XGraphicsUnit.Inch;
                    }
                case GraphicsUnit.Millimeter:
                    {
                        return XGraphicsUnit.Millimeter;
                    }
                case GraphicsUnit.Pixel:
                    {
                        throw new NotSupportedException(CB_Extensions.XGraphicUnitExtensions_ToXGraphicUnit_NotSupportedException.ToFormatInvariant("Pixel"));
                    }
                case GraphicsUnit.Point:
                    {
                        return XGraphicsUnit.Point;
                    }
                case GraphicsUnit.World:
                    {
                        throw new NotSupportedException(CB_Extensions.XGraphicUnitExtensions_ToXGraphicUnit_NotSupportedException.ToFormatInvariant("World"));
                    }
                // All seven GraphicsUnit members have their own case, so this branch is reached
                // only when an integer outside the defined values is cast to GraphicsUnit.
                // ToString then yields the raw number for the message.
                default:
                    {
                        throw new NotSupportedException(CB_Extensions.XGraphicUnitExtensions_ToXGraphicUnit_NotSupportedException.ToFormatInvariant(gdiUnit.ToString()));
                    }
            }
        }
    }
}
