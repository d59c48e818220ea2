using System;

namespace GallaTor.Extensions
{
    #region XColor Extensions
    static class XColorExtensions
    {
        /// <summary>
        /// Convertit une valeur Color en XColor
        /// </summary>
        /// <param name="col">valeur à convertir</param>
        /// <returns>Valeur convertie</returns>
        public static PdfSharp.Drawing.XColor ToXColor(this System.Drawing.Color col)
        {
            // The alpha channel is copied along with red, green and blue, so transparency carries
            // over to PDF output.
            return PdfSharp.Drawing.XColor.FromArgb(col.A, col.R, col.G, col.B);
        }
    }
    #endregion

    #region XFillMode Extensions
    static class XFillModeExtensions
    {
        /// <summary>
        /// Convertit une valeur FillMode en XFillMode
        /// </summary>
        /// <param name="value">valeur à convertir</param>
        /// <returns>Valeur casté</returns>
        public static PdfSharp.Drawing.XFillMode ToXFillMode(this System.Drawing.Drawing2D.FillMode value)
        {
            // This is a plain numeric cast. It is only correct while both enums give Alternate and
            // Winding the same underlying values.
            return (PdfSharp.Drawing.XFillMode)value;
        }
    }
    #endregion

    #region XFont Extensions
    static class XFontExtensions
    {
        /// <summary>
        /// Converti une valeur System.Drawing.Font en PdfSharp.Drawing.XFont par appel au constructeur
        /// et définition de la police comme charactérie unicode
        /// </summary>
        /// <param name="ft">valeur à convertir</param>
        /// <returns>valeur convertie</returns>
        public static PdfSharp.Drawing.XFont ToXFont(this System.Drawing.Font ft)
        {
            if (ft == null) { throw new ArgumentNullException("ft"); }

            // Unicode encoding is forced so that characters outside single-byte encodings still
            // render. Size is taken in points, whatever unit the source font was created with.
            return new PdfSharp.Drawing.XFont(ft.Name, ft.SizeInPoints, (PdfSharp.Drawing.XFontStyle)ft.Style, new PdfSharp.Drawing.XPdfFontOptions(PdfSharp.Pdf.PdfFontEncoding.Unicode));
        }
    }
    #endregion
}
