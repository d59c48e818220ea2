// Stand-in (tests under Mono only): the System.Windows.Media types of PresentationCore that the 010 view models
// store and hand on (an image, a brush, the black brush); they draw nothing.
namespace System.Windows.Media;

public abstract class ImageSource
{
}

public abstract class Brush
{
}

public sealed class SolidColorBrush : Brush
{
}

public static class Brushes
{
    public static SolidColorBrush Black { get; } = new SolidColorBrush();
}
