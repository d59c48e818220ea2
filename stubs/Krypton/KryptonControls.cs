// Stand-in for ComponentFactory.Krypton.Toolkit (not served): the Krypton controls 006 uses, each
// the plain Windows Forms control it draws, with the Krypton members 006 sets (StateCommon, Values...).
using System.ComponentModel;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit;

public class KryptonForm : Form
{
}

public class KryptonLabel : Label
{
    public KryptonLabel()
    {
        AutoSize = true;
        StateCommon = new PaletteContent(this);
        Values = new ContentValues(this, i => Image = i);
    }

    public PaletteContent StateCommon { get; }
    public ContentValues Values { get; }
    public LabelStyle LabelStyle { get; set; }
}

public class KryptonButton : Button
{
    public KryptonButton()
    {
        StateCommon = new PaletteTriple(this);
        Values = new ContentValues(this, i => Image = i);
    }

    public PaletteTriple StateCommon { get; }
    public ContentValues Values { get; }
}

public class KryptonCheckBox : CheckBox
{
    public KryptonCheckBox()
    {
        Values = new ContentValues(this, i => Image = i);
    }

    public ContentValues Values { get; }
}

/// <summary>A text box; each ButtonSpec is a small button docked at its right.</summary>
public class KryptonTextBox : TextBox
{
    public KryptonTextBox()
    {
        StateCommon = new PaletteTriple(this);
        ButtonSpecs = new ButtonSpecCollection(this);
    }

    public PaletteTriple StateCommon { get; }
    public ButtonSpecCollection ButtonSpecs { get; }
}

public class KryptonComboBox : ComboBox, ISupportInitialize
{
    public KryptonComboBox()
    {
        StateCommon = new PaletteComboBoxStates(this);
    }

    public PaletteComboBoxStates StateCommon { get; }
    public bool AlwaysActive { get; set; }

    void ISupportInitialize.BeginInit() { }
    void ISupportInitialize.EndInit() { }
}

public class KryptonCheckedListBox : CheckedListBox
{
}

public class KryptonNumericUpDown : NumericUpDown
{
}

public class KryptonPanel : Panel, ISupportInitialize
{
    public PaletteBackStyle PanelBackStyle { get; set; }

    void ISupportInitialize.BeginInit() { }
    void ISupportInitialize.EndInit() { }
}

/// <summary>A bordered group whose children go in its Panel.</summary>
public class KryptonGroup : UserControl, ISupportInitialize
{
    public KryptonGroup()
    {
        StateCommon = new PaletteTriple(this);
        Panel = new KryptonPanel { Dock = DockStyle.Fill };
        BorderStyle = BorderStyle.FixedSingle;
        Controls.Add(Panel);
    }

    public PaletteTriple StateCommon { get; }
    public KryptonPanel Panel { get; }

    void ISupportInitialize.BeginInit() { }
    void ISupportInitialize.EndInit() { }
}

/// <summary>A group box whose children go in its Panel.</summary>
public class KryptonGroupBox : GroupBox
{
    public KryptonGroupBox()
    {
        Panel = new KryptonPanel { Dock = DockStyle.Fill };
        Controls.Add(Panel);
    }

    public KryptonPanel Panel { get; }
    public PaletteBackStyle GroupBackStyle { get; set; }
}

/// <summary>A one-pixel line drawn as a border.</summary>
public class KryptonBorderEdge : Control
{
    public KryptonBorderEdge()
    {
        BackColor = System.Drawing.SystemColors.ControlDark;
    }

    public Orientation Orientation { get; set; }
    public override bool AutoSize { get; set; }
}
