// Stand-in for ComponentFactory.Krypton.Toolkit (not served): the Krypton data grid and its button and
// date columns, as the plain Windows Forms grid, button and text columns.
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit;

public class KryptonDataGridView : DataGridView
{
    public bool HideOuterBorders { get; set; }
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
