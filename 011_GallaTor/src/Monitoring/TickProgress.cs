using System.Diagnostics;

namespace GallaTor.Monitoring;

/// <summary>
///     Expose une barre de progression permettant de mesurer le temps écoulé depuis son instantiation.
/// </summary>
public sealed class TickProgress : Progress<long>
{
    private readonly Stopwatch _stopwatch = Stopwatch.StartNew();

    public TickProgress(Action<long>? handler)
        : base(handler)
    {
    }

    /// <summary>
    /// These are Stopwatch ticks, Stopwatch.Frequency per second, not TimeSpan ticks.
    /// Progress&lt;T&gt; posts the handler to the SynchronizationContext captured at construction.
    /// </summary>
    public void Report() => ((IProgress<long>)this).Report(this._stopwatch.ElapsedTicks);
}
