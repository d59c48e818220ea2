namespace GallaTor.Winforms.Krypton.Controls
{
    using System.ComponentModel;
    using System.Windows.Forms;

    /// <summary>
    /// Cellule Icône supportant les icônes du pattern "BasicIcons".
    /// </summary>
    public sealed class DataGridViewIconCell : DataGridViewImageCell
    {
        public DataGridViewIconCell() : base()
        {
            // Normal layout draws the icon at its own size instead of stretching or zooming it to
            // the cell.
            base.ImageLayout = DataGridViewImageCellLayout.Normal;
        }

        #region Surcharges

        /// <summary>
        /// A new row starts with the column's default icon index, or -1 when the cell does not
        /// belong to an icon column.
        /// </summary>
        public override object DefaultNewRowValue
        {
            get
            {
                int defaultIconIndex = -1;

                if (OwningColumn is DataGridViewIconColumn column)
                {
                    defaultIconIndex = column.DefaultIconIndex;
                }

                return defaultIconIndex;
            }
        }

        /// <summary>
        /// Génération du contenu affiché dans la cellule depuis sa valeur initiale.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="rowIndex"></param>
        /// <param name="cellStyle"></param>
        /// <param name="valueTypeConverter"></param>
        /// <param name="formattedValueTypeConverter"></param>
        /// <param name="context"></param>
        /// <returns></returns>
        protected override object GetFormattedValue(
            object value,
            int rowIndex,
            ref DataGridViewCellStyle cellStyle,
            TypeConverter valueTypeConverter,
            TypeConverter formattedValueTypeConverter,
            DataGridViewDataErrorContexts context
        )
        {
            if (DataGridView is null)
            {
                return null;
            }

            // Permettre d'avoir des cellStyle génériques
            var grid = (global::GallaTor.Winforms.Krypton.Controls.DataGridView)DataGridView;
            // This cast requires the grid to be this library's DataGridView; any other grid throws
            // InvalidCastException here. Formatting handlers run before the icon is chosen, and
            // their style replaces the incoming one.
            DataGridViewCellFormattingEventArgs stateArg = grid.OnCellFormatting(ColumnIndex,
                                                                                 rowIndex,
                                                                                 value,
                                                                                 FormattedValueType,
                                                                                 cellStyle);
            cellStyle = stateArg.CellStyle;

            int iconIndexToUse = -1;
            GallaTor.UI.Core.BaseBitmapSet iconSetToUse = null;

            // Si c'est une colonne d'icônes
            if (OwningColumn is DataGridViewIconColumn column)
            {
                iconIndexToUse = column.DefaultIconIndex;
                iconSetToUse = column.IconSet;
            }

            // Si une value spécifique a été passée, on la prend
            if (value is int valueAsIconIndex)
            {
                // Only a boxed int overrides the column default. Null, DBNull or any other type
                // keeps the default index.
                iconIndexToUse = valueAsIconIndex;
            }

            // cellStyle can be Nothing in some cases
            // See: http://stackoverflow.com/questions/1086928/datagridviewimagecell-getformattedvalue-cellstyle-can-it-be-null
            cellStyle ??= new DataGridViewCellStyle();
            // Centring is forced after the formatting handlers have run, so they cannot change
            // where the icon sits.
            cellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;

            // Fetch de l'icône
            if (iconSetToUse is null)
            {
                // Without an icon set, no image is returned, whatever index was chosen.
                return null;
            }

            // The index is passed on unchanged, including the default -1.
            return iconSetToUse.GrabImage(iconIndexToUse);
        }

        #endregion Surcharges
    }
}
