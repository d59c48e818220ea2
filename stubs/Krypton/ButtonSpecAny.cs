// Stand-in for ComponentFactory.Krypton.Toolkit (not served): ButtonSpecAny, a button shown inside a
// Krypton text box; here a small plain button docked at the right of the text box.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit;

public class ButtonSpecAny : Component
{
    public PaletteButtonStyle Style { get; set; }
    public LabelStyle ToolTipStyle { get; set; }
    public PaletteButtonSpecStyle Type { get; set; }
    public string UniqueName { get; set; }

    public event EventHandler Click;

    internal void OnClick(EventArgs e) => Click?.Invoke(this, e);
}

/// <summary>The button specs of a text box; each one added gets its button.</summary>
public sealed class ButtonSpecCollection : List<ButtonSpecAny>
{
    private readonly Control _owner;

    internal ButtonSpecCollection(Control owner) { _owner = owner; }

    public new void AddRange(IEnumerable<ButtonSpecAny> specs)
    {
        foreach (var spec in specs)
        {
            Add(spec);
            var button = new Button { Text = "...", Dock = DockStyle.Right, Width = 20, Cursor = Cursors.Default, TabStop = false };
            button.Click += (s, e) => spec.OnClick(e);
            _owner.Controls.Add(button);
        }
    }
}
