// Stand-in for ComponentFactory.Krypton.Toolkit (not served): the Krypton context menu, its items and
// KryptonCommand; shown as a plain ContextMenuStrip built from the items.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit;

public abstract class KryptonContextMenuItemBase : Component
{
    internal abstract void AddTo(ToolStripItemCollection strip);
}

public class KryptonContextMenuHeading : KryptonContextMenuItemBase
{
    public KryptonContextMenuHeading(string text) { Text = text; }

    public string Text { get; set; }

    internal override void AddTo(ToolStripItemCollection strip) =>
        strip.Add(new ToolStripLabel(Text) { Font = new Font(SystemFonts.MenuFont, FontStyle.Bold) });
}

public class KryptonContextMenuItem : KryptonContextMenuItemBase
{
    public KryptonContextMenuItem(string initialText) { Text = initialText; }

    public string Text { get; set; }

    /// <summary>The command run on click; it also gives the enabled state.</summary>
    public KryptonCommand KryptonCommand { get; set; }

    internal override void AddTo(ToolStripItemCollection strip)
    {
        var item = new ToolStripMenuItem(Text) { Enabled = KryptonCommand == null || KryptonCommand.Enabled };
        item.Click += (s, e) => KryptonCommand?.PerformExecute();
        strip.Add(item);
    }
}

public class KryptonContextMenuItems : KryptonContextMenuItemBase
{
    public List<KryptonContextMenuItemBase> Items { get; } = new List<KryptonContextMenuItemBase>();

    internal override void AddTo(ToolStripItemCollection strip)
    {
        foreach (var item in Items)
            item.AddTo(strip);
    }
}

public class KryptonContextMenu : Component
{
    private ContextMenuStrip _strip;

    public List<KryptonContextMenuItemBase> Items { get; } = new List<KryptonContextMenuItemBase>();

    public bool Show(object caller) => Show(caller, Control.MousePosition);

    /// <summary>
    /// This stub rebuilds the strip from Items on every call and always returns true; Krypton's
    /// Show returns false when an Opening handler cancels the menu.
    /// </summary>
    public bool Show(object caller, Point screenPt)
    {
        _strip?.Dispose();
        _strip = new ContextMenuStrip();
        foreach (var item in Items)
            item.AddTo(_strip.Items);
        _strip.Show(screenPt);
        return true;
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing) _strip?.Dispose();
        base.Dispose(disposing);
    }
}

public class KryptonCommand : Component
{
    public string Text { get; set; }
    public bool Enabled { get; set; } = true;

    public event EventHandler Execute;

    public void PerformExecute()
    {
        if (Enabled) Execute?.Invoke(this, EventArgs.Empty);
    }
}
