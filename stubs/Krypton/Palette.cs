// Stand-in for ComponentFactory.Krypton.Toolkit (not served): the palette enums, palettes and state
// values that 006 sets. Values are kept; only back and text colours are applied to the control.
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit;

public enum PaletteBackStyle { Control, ControlClient, FormMain, PanelAlternate, TabCustom2 }
public enum PaletteButtonSpecStyle { Context }
public enum PaletteButtonStyle { Inherit }
[System.Flags]
public enum PaletteDrawBorders { None = 0, Top = 1, Bottom = 2, Left = 4, Right = 8, All = 15 }
public enum PaletteImageEffect { Inherit }
public enum PaletteImageStyle { Inherit, Stretch }
public enum PaletteModeManager
{
    ProfessionalSystem, ProfessionalOffice2003, Office2007Blue, Office2007Silver, Office2007Black,
    Office2010Blue, Office2010Silver, Office2010Black, SparkleBlue, SparkleOrange, SparklePurple
}
public enum PaletteRelativeAlign { Inherit, Near, Center, Far }
public enum PaletteState { Normal }
public enum PaletteTextTrim { Inherit }
public enum LabelStyle { BoldPanel, ToolTip }

/// <summary>A palette: its base font and the back colours of the styles 006 reads.</summary>
public class PaletteBase
{
    private readonly Color _form;
    private readonly Color _client;

    internal PaletteBase(Color form, Color client)
    {
        _form = form;
        _client = client;
    }

    public float BaseFontSize { get; set; }
    public string BaseFontName { get; set; }

    public Color GetBackColor1(PaletteBackStyle style, PaletteState state)
    {
        return style switch
        {
            PaletteBackStyle.FormMain => _form,
            PaletteBackStyle.ControlClient => _client,
            _ => SystemColors.Control
        };
    }
}

/// <summary>Back colour of a state; Color1 is applied to the control's BackColor.</summary>
public sealed class PaletteBack
{
    private readonly Control _owner;
    private Color _color1 = Color.Empty;

    internal PaletteBack(Control owner) { _owner = owner; }

    public Color Color1
    {
        get => _color1;
        set { _color1 = value; _owner.BackColor = value; }
    }
}

public sealed class PaletteBorder
{
    public PaletteDrawBorders DrawBorders { get; set; } = PaletteDrawBorders.All;
    public PaletteImageStyle ImageStyle { get; set; }
    public int Rounding { get; set; }
}

public sealed class PaletteContentText
{
    public PaletteImageStyle ImageStyle { get; set; }
    public PaletteRelativeAlign TextH { get; set; }
    public PaletteRelativeAlign TextV { get; set; }
    public PaletteTextTrim Trim { get; set; }
}

public sealed class PaletteContentImage
{
    public PaletteImageEffect Effect { get; set; }
    public PaletteRelativeAlign ImageH { get; set; }
}

/// <summary>Content of a state; Color1 is applied to the control's ForeColor.</summary>
public sealed class PaletteContent
{
    private readonly Control _owner;
    private Color _color1 = Color.Empty;

    internal PaletteContent(Control owner) { _owner = owner; }

    public Color Color1
    {
        get => _color1;
        set { _color1 = value; _owner.ForeColor = value; }
    }

    public Padding Padding { get; set; } = new Padding(-1);
    public PaletteContentText ShortText { get; } = new PaletteContentText();
    public PaletteContentImage Image { get; } = new PaletteContentImage();
}

/// <summary>Back, border and content of a state.</summary>
public sealed class PaletteTriple
{
    internal PaletteTriple(Control owner)
    {
        Back = new PaletteBack(owner);
        Content = new PaletteContent(owner);
    }

    public PaletteBack Back { get; }
    public PaletteBorder Border { get; } = new PaletteBorder();
    public PaletteContent Content { get; }
}

/// <summary>The combo box part of a KryptonComboBox state.</summary>
public sealed class PaletteComboBoxStates
{
    internal PaletteComboBoxStates(Control owner) { ComboBox = new PaletteTriple(owner); }

    public PaletteTriple ComboBox { get; }
}

/// <summary>Text and image shown by a label, button or check box (Values).</summary>
public sealed class ContentValues
{
    private readonly Control _owner;
    private readonly System.Action<Image> _setImage;
    private Image _image;

    internal ContentValues(Control owner, System.Action<Image> setImage)
    {
        _owner = owner;
        _setImage = setImage;
    }

    public string Text
    {
        get => _owner.Text;
        set => _owner.Text = value;
    }

    public Image Image
    {
        get => _image;
        set { _image = value; _setImage?.Invoke(value); }
    }
}
