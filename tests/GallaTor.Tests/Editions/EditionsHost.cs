using System.Diagnostics;
using PdfSharp.Fonts;
using Xunit;

namespace GallaTor.Tests.Editions;

/// <summary>
/// What a program that prints sets up on this host: PDFsharp's font source (the Liberation fonts of the
/// Debian package fonts-liberation) and the CUPS queue (a cups-pdf printer, the default one, writing to
/// ~/PDF). Reads PDF files back with poppler-utils.
/// </summary>
public static class EditionsHost
{
    private const string FontDir = "/usr/share/fonts/truetype/liberation/";
    private static readonly object Lock = new object();

    /// <summary>Sets the PDFsharp font resolver once for the process.</summary>
    public static void Setup()
    {
        lock (Lock)
        {
            if (GlobalFontSettings.FontResolver == null)
            {
                GlobalFontSettings.FontResolver = new LiberationFonts();
            }
        }
    }

    private sealed class LiberationFonts : IFontResolver
    {
        // Every family (Arial, Times...) is drawn with Liberation Sans, metric-compatible with Arial.
        public FontResolverInfo ResolveTypeface(string familyName, bool isBold, bool isItalic) =>
            new FontResolverInfo("LiberationSans-" + (isBold ? (isItalic ? "BoldItalic" : "Bold") : (isItalic ? "Italic" : "Regular")));

        public byte[] GetFont(string faceName) => File.ReadAllBytes(FontDir + faceName + ".ttf");
    }

    public static string Run(string file, string args)
    {
        var psi = new ProcessStartInfo(file, args) { RedirectStandardOutput = true, UseShellExecute = false };
        using var p = Process.Start(psi);
        string output = p.StandardOutput.ReadToEnd();
        p.WaitForExit();
        return output;
    }

    /// <summary>Text of a PDF file (pdftotext).</summary>
    public static string PdfText(string path) => Run("pdftotext", "-layout \"" + path + "\" -");

    /// <summary>Number of pages and size (points) of the first page (pdfinfo).</summary>
    public static (int Pages, double Width, double Height) PdfInfo(string path)
    {
        string info = Run("pdfinfo", "\"" + path + "\"");
        var pages = int.Parse(System.Text.RegularExpressions.Regex.Match(info, @"Pages:\s+(\d+)").Groups[1].Value);
        var size = System.Text.RegularExpressions.Regex.Match(info, @"Page size:\s+([\d.]+) x ([\d.]+)");
        return (pages, double.Parse(size.Groups[1].Value, System.Globalization.CultureInfo.InvariantCulture),
                double.Parse(size.Groups[2].Value, System.Globalization.CultureInfo.InvariantCulture));
    }

    /// <summary>Ids of the jobs the CUPS queue has completed.</summary>
    public static List<string> CompletedJobs() =>
        Run("lpstat", "-W completed -o").Split('\n').Where(l => l.Trim().Length > 0).Select(l => l.Split(' ')[0]).ToList();

    /// <summary>Waits for the jobs sent after <paramref name="before"/> to be printed; returns the PDF files cups-pdf wrote.</summary>
    public static List<string> WaitForPrintedFiles(List<string> before, int count)
    {
        string outDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF");
        var watch = Stopwatch.StartNew();
        List<string> files;
        do
        {
            Thread.Sleep(250);
            files = CompletedJobs().Except(before)
                .Select(job => Directory.Exists(outDir) ? Directory.GetFiles(outDir, "*-job_" + job.Substring(job.LastIndexOf('-') + 1) + ".pdf").FirstOrDefault() : null)
                .Where(f => f != null).ToList();
        } while (files.Count < count && watch.Elapsed < TimeSpan.FromSeconds(60));
        return files;
    }
}

/// <summary>Tests that print share the one CUPS queue: they run one after the other.</summary>
[CollectionDefinition("Impression", DisableParallelization = true)]
public sealed class ImpressionCollection
{
}
