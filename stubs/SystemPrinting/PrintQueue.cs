// Stand-in: System.Printing.LocalPrintServer and PrintQueue (Windows only), reduced to the default queue and its
// number of jobs, read from CUPS (lpstat).
using System.Diagnostics;

namespace System.Printing;

public class LocalPrintServer : IDisposable
{
    /// <summary>The CUPS default destination, or null when there is none.</summary>
    public PrintQueue DefaultPrintQueue
    {
        get
        {
            string line = PrintQueue.Lpstat("-d").Trim();
            int colon = line.LastIndexOf(':');
            return line.StartsWith("system default destination") && colon > 0 ? new PrintQueue(line.Substring(colon + 1).Trim()) : null;
        }
    }

    public void Dispose() { }
}

public class PrintQueue : IDisposable
{
    internal PrintQueue(string name) => Name = name;

    public string Name { get; }

    /// <summary>Jobs not yet completed, as of the last <see cref="Refresh"/>.</summary>
    public int NumberOfJobs { get; private set; }

    public void Refresh()
        => NumberOfJobs = Lpstat("-o " + Name).Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries).Length;

    internal static string Lpstat(string args)
    {
        try
        {
            using Process p = Process.Start(new ProcessStartInfo("lpstat", args) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true });
            string output = p.StandardOutput.ReadToEnd();
            p.WaitForExit();
            return output;
        }
        catch (ComponentModel.Win32Exception)
        {
            return string.Empty;
        }
    }

    public void Dispose() { }
}
