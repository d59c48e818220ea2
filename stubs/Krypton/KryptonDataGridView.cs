// Stand-in for ComponentFactory.Krypton.Toolkit (not served): the Krypton data grid and its button and
// date columns, as the plain Windows Forms grid, button and text columns.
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
