namespace GallaTor.Winforms.Krypton.Controls
{
    using ComponentFactory.Krypton.Toolkit;
    using System.Windows.Forms;

    /// <summary>
    /// Colonne Bouton supportant le swap d'état "Button"/"TextBox".
    /// </summary>
    public sealed class DataGridViewEnhancedButtonColumn : KryptonDataGridViewButtonColumn
    {
        public DataGridViewEnhancedButtonColumn() : base()
        {
            // New rows clone this template, so every cell added to the column is an enhanced
            // button cell.
            CellTemplate = new DataGridViewEnhancedButtonCell();
        }
    }
}
