/*
 * Keeps the column's decimal-entry settings on its cell template and spreads them to the existing
 * cells. Each of the five settings (minimum, maximum, maximum decimals, show zero, max length) is
 * read from the template. When one is written, the value is stored on the template first. Then, if
 * the column belongs to a grid, every row's cell gets it through the cell's internal Set methods,
 * and the column is invalidated once. A missing template makes both the getter and the setter
 * throw InvalidOperationException. The CellTemplate setter accepts only
 * DataGridViewDecimalTextBoxCell instances, which the template cast depends on.
 */
namespace GallaTor.Winforms.Krypton.Controls
{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;

    /// <summary>
    /// Represents a column of DataGridViewDecimalTextBoxCellLibrary controls in a <see cref="System.Windows.Forms.DataGridView"/>.
    /// </summary>
    public class DataGridViewDecimalTextBoxColumn : DataGridViewColumn
    {
        /// <summary>
        /// Fabrique une instance de <see cref="DataGridViewDecimalTextBoxColumn"/>.
        /// </summary>
        public DataGridViewDecimalTextBoxColumn() : base(new DataGridViewDecimalTextBoxCell())
        {
        }

        /// <summary>
        /// Obtient ou définit la valeur minimale autorisée.
        /// </summary>
        [Category("Appearance")]
        [DefaultValue(Int32.MinValue)]
        [Description("Indique la valeur minimale autorisée.")]
        [RefreshProperties(RefreshProperties.All)]
        public decimal MinimumValue
        {
            get
            {
                // The template is null only when CellTemplate holds no cell. The cast in
                // DecimalTextBoxCellTemplate turns null into null, so this check sees it instead
                // of a NullReferenceException.
                if (DecimalTextBoxCellTemplate == null)
                {
                    throw new InvalidOperationException(WelveLor_Controls.DataGridViewDecimalTextBoxColumn_InvalidOperationException);
                }
                return DecimalTextBoxCellTemplate.MinimumValue;
            }
            set
            {
                if (DecimalTextBoxCellTemplate == null)
                {
                    throw new InvalidOperationException(WelveLor_Controls.DataGridViewDecimalTextBoxColumn_InvalidOperationException);
                }
                // The template is set first because the grid clones it for rows added later, and
                // the cell's Clone copies all five settings. The loop below then covers the rows
                // that already exist.
                DecimalTextBoxCellTemplate.MinimumValue = value;
                if (DataGridView != null)
                {
                    // With no grid attached, only the template changes; existing cells are reached
                    // only through DataGridView.Rows.
                    var rows = DataGridView.Rows;
                    var rowCount = rows.Count;
                    // Visits indexes 0 to Count - 1, which includes the new-row placeholder when
                    // the grid shows one. When Count is 0, the loop body never runs.
                    for (var i = 0; i <= rowCount - 1; i++)
                    {
                        // SharedRow returns the row without unsharing it, so a shared cell may
                        // stand for several rows. Its own RowIndex is then -1, so the loop index
                        // is passed explicitly.
                        var dataGridViewRow = rows.SharedRow(i);
                        // A direct cast, so a cell of another type in this column throws
                        // InvalidCastException here; the null check only covers a missing cell.
                        var cell = (DataGridViewDecimalTextBoxCell)dataGridViewRow.Cells[Index];
                        if (cell != null)
                        {
                            // SetMinimumValue stores the value and pushes it to the editing
                            // control only when i is that control's editing row. For example, with
                            // three rows and row 1 in edit, row 1's open editor gets the new
                            // minimum at once, while rows 0 and 2 only store it. Unlike the cell's
                            // public property, it does not repaint.
                            cell.SetMinimumValue(i, value);
                        }
                    }
                    // The Set methods do not repaint, so a single column invalidation redraws
                    // every cell after all of them are updated.
                    DataGridView.InvalidateColumn(Index);
                }
            }
        }

        /// <summary>
        /// Obtient ou définit la valeur maximale autorisée.
        /// </summary>
        [Category("Appearance")]
        [DefaultValue(Int32.MaxValue)]
        [Description("Indique la valeur maximale autorisée.")]
        [RefreshProperties(RefreshProperties.All)]
        public decimal MaximumValue
        {
            get
            {
                if (DecimalTextBoxCellTemplate == null)
                {
                    throw new InvalidOperationException(WelveLor_Controls.DataGridViewDecimalTextBoxColumn_InvalidOperationException);
                }
                return DecimalTextBoxCellTemplate.MaximumValue;
            }
            set
            {
                if (DecimalTextBoxCellTemplate == null)
                {
                    throw new InvalidOperationException(WelveLor_Controls.DataGridViewDecimalTextBoxColumn_InvalidOperationException);
                }
                // Same order as MinimumValue: the template first, then each existing cell, then
                // one repaint.
                DecimalTextBoxCellTemplate.MaximumValue = value;
                if (DataGridView != null)
                {
                    var rows = DataGridView.Rows;
                    var rowCount = rows.Count;
                    for (var i = 0; i <= rowCount - 1; i++)
                    {
                        var dataGridViewRow = rows.SharedRow(i);
                        var cell = (DataGridViewDecimalTextBoxCell)dataGridViewRow.Cells[Index];
                        if (cell != null)
                        {
                            // Updates the open editor's maximum only when row i is being edited,
                            // which also changes when the Up key stays inside the editor.
                            cell.SetMaximumValue(i, value);
                        }
                    }
                    DataGridView.InvalidateColumn(Index);
                }
            }
        }

        /// <summary>
        /// Obtient ou définit la valeur maximale autorisée.
        /// </summary>
        [Category("Appearance")]
        [DefaultValue(-1)]
        [Description("Indique la valeur maximale autorisée.")]
        public int MaximumDecimales
        {
            get
            {
                if (DecimalTextBoxCellTemplate == null)
                {
                    throw new InvalidOperationException(WelveLor_Controls.DataGridViewDecimalTextBoxColumn_InvalidOperationException);
                }
                return DecimalTextBoxCellTemplate.MaximumDecimales;
            }
            set
            {
                if (DecimalTextBoxCellTemplate == null)
                {
                    throw new InvalidOperationException(WelveLor_Controls.DataGridViewDecimalTextBoxColumn_InvalidOperationException);
                }
                // -1 means no limit on decimals, matching the template's default; the value is
                // passed on unchecked.
                DecimalTextBoxCellTemplate.MaximumDecimales = value;
                if (DataGridView != null)
                {
                    var rows = DataGridView.Rows;
                    var rowCount = rows.Count;
                    for (var i = 0; i <= rowCount - 1; i++)
                    {
                        var dataGridViewRow = rows.SharedRow(i);
                        var cell = (DataGridViewDecimalTextBoxCell)dataGridViewRow.Cells[Index];
                        if (cell != null)
                        {
                            // The row index again decides whether the live editing control
                            // receives the new limit.
                            cell.SetMaximumDecimales(i, value);
                        }
                    }
                    DataGridView.InvalidateColumn(Index);
                }
            }
        }

        /// <summary>
        /// Obtient ou définit si doit on afficher des 0.
        /// </summary>
        [Category("Appearance")]
        [DefaultValue(true)]
        [Description("Indique la valeur maximale autorisée.")]
        public bool ShowZero
        {
            get
            {
                if (DecimalTextBoxCellTemplate == null)
                {
                    throw new InvalidOperationException(WelveLor_Controls.DataGridViewDecimalTextBoxColumn_InvalidOperationException);
                }
                return DecimalTextBoxCellTemplate.ShowZero;
            }
            set
            {
                if (DecimalTextBoxCellTemplate == null)
                {
                    throw new InvalidOperationException(WelveLor_Controls.DataGridViewDecimalTextBoxColumn_InvalidOperationException);
                }
                // On the cell, this value makes GetFormattedValue return an empty string for a
                // zero value when false.
                DecimalTextBoxCellTemplate.ShowZero = value;

                if (DataGridView != null)
                {
                    var rows = DataGridView.Rows;
                    var rowCount = rows.Count;
                    for (var i = 0; i <= rowCount - 1; i++)
                    {
                        var dataGridViewRow = rows.SharedRow(i);
                        // Uses as instead of a cast, so a cell of another type is skipped here
                        // rather than raising an exception.
                        var cell = dataGridViewRow.Cells[Index] as DataGridViewDecimalTextBoxCell;
                        if (cell != null)
                        {
                            cell.SetShowZero(i, value);
                        }
                    }
                    // A repaint is needed here for displayed zeros to appear or vanish, since the
                    // formatted text depends on ShowZero.
                    DataGridView.InvalidateColumn(Index);
                }
            }
        }

        /// <summary>
        /// Obtient ou définit le nombre maximum de caractère autorisé (-1 = Pas de limite).
        /// </summary>
        [Category("Appearance")]
        [DefaultValue(-1)]
        [Description("Indique le nombre maximum de caractère autorisé (-1 = Pas de limite).")]
        public int MaxLength
        {
            get
            {
                if (DecimalTextBoxCellTemplate == null)
                {
                    throw new InvalidOperationException(WelveLor_Controls.DataGridViewDecimalTextBoxColumn_InvalidOperationException);
                }
                return DecimalTextBoxCellTemplate.MaxLength;
            }
            set
            {
                if (DecimalTextBoxCellTemplate == null)
                {
                    throw new InvalidOperationException(WelveLor_Controls.DataGridViewDecimalTextBoxColumn_InvalidOperationException);
                }
                // -1 means no character limit, the template's default.
                DecimalTextBoxCellTemplate.MaxLength = value;
                if (DataGridView != null)
                {
                    var rows = DataGridView.Rows;
                    var rowCount = rows.Count;
                    for (var i = 0; i <= rowCount - 1; i++)
                    {
                        var dataGridViewRow = rows.SharedRow(i);
                        var cell = (DataGridViewDecimalTextBoxCell)dataGridViewRow.Cells[Index];
                        if (cell != null)
                        {
                            // Only the cell on the row being edited forwards the new length to its
                            // editing control.
                            cell.SetMaxLength(i, value);
                        }
                    }
                    DataGridView.InvalidateColumn(Index);
                }
            }
        }

        private DataGridViewDecimalTextBoxCell DecimalTextBoxCellTemplate
        {
            // The cast cannot fail on a non-null template, because the constructor supplies a
            // DataGridViewDecimalTextBoxCell and the CellTemplate setter rejects other types. A
            // null template casts to null.
            get { return (DataGridViewDecimalTextBoxCell)CellTemplate; }
        }

        /// <summary>
        /// Obtient ou définit le modèle de cellule utilisé comme modèle pour toutes les cellules de la colonne.
        /// </summary>
        /// <value>Une instance de <see cref="System.Windows.Forms.DataGridViewCell"/>.</value>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override DataGridViewCell CellTemplate
        {
            get
            {
                return base.CellTemplate;
            }
            set
            {
                // Verify that the cell template is a DataGridViewDecimalTextBoxCell
                if (value == null)
                {
                    // Null is rejected, so after construction the template stays non-null through
                    // this setter.
                    throw new ArgumentNullException("value");
                }
                // IsAssignableFrom also accepts subclasses of DataGridViewDecimalTextBoxCell, so
                // derived cells can serve as templates.
                if (value != null && !typeof(DataGridViewDecimalTextBoxCell).IsAssignableFrom(value.GetType()))
                {
                    throw new InvalidCastException(WelveLor_Controls.DataGridViewDecimalTextBoxColumn_CellTemplate_InvalidCastException);
                }
                // The base setter stores the template that later rows are cloned from; existing
                // cells are not replaced.
                base.CellTemplate = value;
            }
        }

        /// <summary>
        /// Retourne une réprésentation de la colonne sous forme de chaine de caractère.
        /// </summary>
        /// <returns>Une chaîne que décrit la colonne.</returns>
        public override string ToString()
        {
            // Index is -1 while the column is not in a grid's column collection.
            return "DataGridViewDecimalTextBoxColumn { Name=" + Name + ", Index=" + Index + " }";
        }
    }
}
