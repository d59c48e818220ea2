using System.Diagnostics;
using System.Drawing.Printing;
using PdfSharp.Fonts;
using Xunit;
using Xunit.Abstractions;
using Xunit.Sdk;

[assembly: TestFramework("GallaTor.Tests.Editions.HoteImpression", "GallaTor.Tests")]

namespace GallaTor.Tests.Editions;

/// <summary>
/// What a program that prints sets up on this host when it starts: PDFsharp's font source (the Liberation
/// fonts of the Debian package fonts-liberation), and the printer list, read once before any thread makes a
/// PrintDocument (Mono fills that list unguarded). The printer is the CUPS queue, a cups-pdf printer that
/// is the default one and writes to ~/PDF. PDF files are read back with poppler-utils.
/// </summary>
public static class EditionsHost
{
    private const string FontDir = "/usr/share/fonts/truetype/liberation/";

    internal static void Setup()
    {
        GlobalFontSettings.FontResolver = new LiberationFonts();
        _ = new PrinterSettings().PrinterName;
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

    /// <summary>Printed on every test page, so that a test finds its own jobs even when another run shares the queue.</summary>
    public static readonly string Marque = "essai-" + Guid.NewGuid().ToString("N").Substring(0, 8);

    private static string RawText(string path) => Run("pdftotext", "-layout \"" + path + "\" -");

    /// <summary>Text of a PDF file (pdftotext), without the run's mark.</summary>
    public static string PdfText(string path) => RawText(path).Replace(Marque, "").Trim();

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

    /// <summary>Waits for this run's jobs sent after <paramref name="before"/> to be printed; returns the PDF files cups-pdf wrote.</summary>
    public static List<string> WaitForPrintedFiles(List<string> before, int count)
    {
        string outDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF");
        var watch = Stopwatch.StartNew();
        var seen = new Dictionary<string, string>(); // job -> its file if this run printed it, else null
        do
        {
            Thread.Sleep(250);
            foreach (var job in CompletedJobs().Except(before).Where(j => !seen.ContainsKey(j)))
            {
                string file = !Directory.Exists(outDir) ? null : Directory.GetFiles(outDir, "*-job_" + job.Substring(job.LastIndexOf('-') + 1) + ".pdf").FirstOrDefault();
                if (file != null) seen[job] = RawText(file).Contains(Marque) ? file : null;
            }
        } while (seen.Values.Count(f => f != null) < count && watch.Elapsed < TimeSpan.FromSeconds(60));
        return seen.Values.Where(f => f != null).ToList();
    }
}

/// <summary>The test run is the program here: it sets the host up once, before any test runs.</summary>
public sealed class HoteImpression : XunitTestFramework
{
    public HoteImpression(IMessageSink messageSink) : base(messageSink) => EditionsHost.Setup();
}
