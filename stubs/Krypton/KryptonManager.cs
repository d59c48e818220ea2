// Stand-in for ComponentFactory.Krypton.Toolkit (not served): KryptonManager, the application-wide
// strings and palette settings. Global settings are static, as an instance only reaches them.
using System.ComponentModel;
using System.Drawing;

namespace ComponentFactory.Krypton.Toolkit;

public sealed class KryptonManager : Component
{
    private static readonly PaletteBase _professional = new PaletteBase(SystemColors.Control, SystemColors.Window);
    private static PaletteBase _globalPalette;
    private static PaletteModeManager _globalPaletteMode = PaletteModeManager.Office2007Blue;
    private static bool _allowFormChrome = true;
    private static bool _applyToolstrips = true;

    public static PaletteBase PaletteOffice2007Blue { get; } = new PaletteBase(Color.FromArgb(191, 219, 255), Color.White);
    public static PaletteBase PaletteOffice2007Silver { get; } = new PaletteBase(Color.FromArgb(208, 212, 221), Color.White);
    /// <summary>
    /// CurrentGlobalPalette maps the Office 2010 modes to these Office 2007 palettes, whereas
    /// Krypton has separate Office 2010 palettes.
    /// </summary>
    public static PaletteBase PaletteOffice2007Black { get; } = new PaletteBase(Color.FromArgb(83, 83, 83), Color.White);

    /// <summary>The custom palette when one is set, else the one of the palette mode.</summary>
    public static PaletteBase CurrentGlobalPalette => _globalPalette ?? _globalPaletteMode switch
    {
        PaletteModeManager.ProfessionalSystem or PaletteModeManager.ProfessionalOffice2003 => _professional,
        PaletteModeManager.Office2007Black or PaletteModeManager.Office2010Black => PaletteOffice2007Black,
        PaletteModeManager.Office2007Silver or PaletteModeManager.Office2010Silver => PaletteOffice2007Silver,
        _ => PaletteOffice2007Blue
    };

    public KryptonGlobalStrings GlobalStrings { get; } = KryptonGlobalStrings.Instance;

    public PaletteBase GlobalPalette { get => _globalPalette; set => _globalPalette = value; }
    public PaletteModeManager GlobalPaletteMode { get => _globalPaletteMode; set => _globalPaletteMode = value; }
    public bool GlobalAllowFormChrome { get => _allowFormChrome; set => _allowFormChrome = value; }
    public bool GlobalApplyToolstrips { get => _applyToolstrips; set => _applyToolstrips = value; }

    public void ResetGlobalPalette() => _globalPalette = null;
    public void ResetGlobalPaletteMode() => _globalPaletteMode = PaletteModeManager.Office2007Blue;
    public void ResetGlobalAllowFormChrome() => _allowFormChrome = true;
    public void ResetGlobalApplyToolstrips() => _applyToolstrips = true;
}

/// <summary>Captions of the dialog buttons, shared by the whole application.</summary>
public sealed class KryptonGlobalStrings
{
    internal static readonly KryptonGlobalStrings Instance = new KryptonGlobalStrings();

    public string OK { get; set; }
    public string Cancel { get; set; }
    public string Yes { get; set; }
    public string No { get; set; }
    public string Abort { get; set; }
    public string Retry { get; set; }
    public string Ignore { get; set; }
    public string Close { get; set; }
}
