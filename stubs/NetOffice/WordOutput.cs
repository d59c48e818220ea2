// Stand-in: what the NetOffice Word stand-in writes for SaveAs (plain text), ExportAsFixedFormat (a PDF of the
// text, Helvetica, A4) and PrintOut (the text printed through System.Drawing.Printing, so CUPS under Mono).
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Text;

namespace NetOffice.WordApi
{
    /// <summary>
    /// Word's ExportAsFixedFormat keeps the document's layout. Here each page gets at most 60 plain
    /// lines, long lines are not wrapped, and tabs become single spaces, so table columns are lost.
    /// </summary>
    internal static class WordOutput
    {
        private const int LinesPerPage = 60;

        /// <summary>Paragraphs give lines, table cells are separated by tabs.</summary>
        internal static string PlainText(Document doc)
            => doc.Body.ToString().Replace("\a\r", "\r").Replace('\a', '\t').TrimEnd('\r').Replace("\r", "\r\n") + "\r\n";

        private static string[] Lines(Document doc) => PlainText(doc).TrimEnd('\r', '\n').Split(new[] { "\r\n" }, System.StringSplitOptions.None);

        internal static void WritePdf(Document doc, string fileName)
        {
            Encoding latin1 = Encoding.GetEncoding(28591);
            List<string[]> pages = Lines(doc).Select((l, i) => (l, i)).GroupBy(x => x.i / LinesPerPage, x => x.l).Select(g => g.ToArray()).ToList();
            List<string> objects = new()
            {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [" + string.Join(" ", pages.Select((_, i) => (4 + 2 * i) + " 0 R")) + "] /Count " + pages.Count + " >>",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
            };
            foreach (string[] page in pages)
            {
                StringBuilder content = new("BT /F1 11 Tf 13 TL 57 785 Td\n");
                foreach (string line in page)
                    content.Append('(').Append(line.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)").Replace('\t', ' ')).Append(") Tj T*\n");
                content.Append("ET");
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " + (objects.Count + 2) + " 0 R >>");
                objects.Add("<< /Length " + latin1.GetByteCount(content.ToString()) + " >>\nstream\n" + content + "\nendstream");
            }
            using FileStream fs = File.Create(fileName);
            void Write(string s) { byte[] b = latin1.GetBytes(s); fs.Write(b, 0, b.Length); }
            Write("%PDF-1.4\n");
            List<long> offsets = new();
            for (int i = 0; i < objects.Count; i++)
            {
                offsets.Add(fs.Position);
                Write((i + 1) + " 0 obj\n" + objects[i] + "\nendobj\n");
            }
            long xref = fs.Position;
            Write("xref\n0 " + (objects.Count + 1) + "\n0000000000 65535 f \n" + string.Concat(offsets.Select(o => o.ToString("D10") + " 00000 n \n")));
            Write("trailer\n<< /Size " + (objects.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
        }

        /// <summary>
        /// Word's PrintOut prints the laid-out document. Here only the plain lines are drawn, in
        /// 10-point sans-serif and without wrapping, as many as fit between the margins on each
        /// page.
        /// </summary>
        internal static void Print(Document doc, string printerName)
        {
            Queue<string> lines = new(Lines(doc));
            using PrintDocument pd = new() { DocumentName = doc.Name };
            if (!string.IsNullOrEmpty(printerName))
                pd.PrinterSettings.PrinterName = printerName;
            using System.Drawing.Font font = new(FontFamily.GenericSansSerif, 10);
            pd.PrintPage += (s, e) =>
            {
                float y = e.MarginBounds.Top;
                while (lines.Count > 0 && y + font.GetHeight(e.Graphics) <= e.MarginBounds.Bottom)
                {
                    e.Graphics.DrawString(lines.Dequeue(), font, Brushes.Black, e.MarginBounds.Left, y);
                    y += font.GetHeight(e.Graphics);
                }
                e.HasMorePages = lines.Count > 0;
            };
            pd.Print();
        }
    }
}
