using System.Globalization;

namespace GallaTor.Tests;

/// <summary>
/// The resource texts no designer comment shows are empty, and the status bar and the log refuse
/// an empty message: for the tests, a designer class reads its key name where its value is empty.
/// </summary>
internal sealed class KeyNameTexts : System.Resources.ResourceManager
{
    private readonly System.Resources.ResourceManager _inner;

    private KeyNameTexts(System.Resources.ResourceManager inner) => _inner = inner;

    public override string GetString(string name, CultureInfo culture)
    {
        string value = _inner.GetString(name, culture);
        return string.IsNullOrEmpty(value) ? name : value;
    }

    public static void Use(Type designer)
    {
        var field = designer.GetField("resourceMan", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static);
        var current = (System.Resources.ResourceManager)designer.GetProperty("ResourceManager", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).GetValue(null);
        if (current is not KeyNameTexts) field.SetValue(null, new KeyNameTexts(current));
    }
}
