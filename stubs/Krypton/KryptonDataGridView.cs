// Stand-in for ComponentFactory.Krypton.Toolkit (not served): the Krypton data grid and its button and
// date columns, as the plain Windows Forms grid, button and text columns.
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit;

public class KryptonDataGridView : DataGridView
{
    private static readonly bool _mono = System.Type.GetType("Mono.Runtime") != null;

    public bool HideOuterBorders { get; set; }

    /// <summary>Mono fills the rows of a data source without raising RowsAdded, which .NET raises: raised here.</summary>
    protected override void OnDataBindingComplete(DataGridViewBindingCompleteEventArgs e)
    {
        base.OnDataBindingComplete(e);
        if (_mono && e.ListChangedType == System.ComponentModel.ListChangedType.Reset && Rows.Count > 0)
            OnRowsAdded(new DataGridViewRowsAddedEventArgs(0, Rows.Count));
    }

    private Size _placedFor;

    public KryptonDataGridView() => _placedFor = Size;

    /// <summary>Mono's grid does not move its anchored child controls (the 006 border edges) when it is resized, which .NET does: done here.</summary>
    protected override void OnSizeChanged(System.EventArgs e)
    {
        base.OnSizeChanged(e);
        int dx = Width - _placedFor.Width, dy = Height - _placedFor.Height;
        _placedFor = Size;
        if (!_mono) return;
        foreach (Control c in Controls)
        {
            if (c is ScrollBar) continue;
            Rectangle b = c.Bounds;
            if ((c.Anchor & AnchorStyles.Right) != 0) { if ((c.Anchor & AnchorStyles.Left) != 0) b.Width += dx; else b.X += dx; }
            if ((c.Anchor & AnchorStyles.Bottom) != 0) { if ((c.Anchor & AnchorStyles.Top) != 0) b.Height += dy; else b.Y += dy; }
            c.Bounds = b;
        }
    }

    /// <summary>.NET paints with the grid's ForeColor where the default cell style sets none; Mono paints such text transparent: done here.</summary>
    protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e)
    {
        if (_mono && e.CellStyle.ForeColor.IsEmpty)
            e.CellStyle.ForeColor = ForeColor;
        base.OnCellPainting(e);
    }
}

public class KryptonDataGridViewButtonColumn : DataGridViewButtonColumn
{
}

public class KryptonDataGridViewButtonCell : DataGridViewButtonCell
{
}

/// <summary>A date column, edited as text in the cell's date format.</summary>
public class KryptonDataGridViewDateTimePickerColumn : DataGridViewTextBoxColumn
{
    public KryptonDataGridViewDateTimePickerColumn()
    {
        DefaultCellStyle.Format = "d";
    }
}
