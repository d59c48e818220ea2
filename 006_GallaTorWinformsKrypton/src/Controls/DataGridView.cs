/*
 * A Krypton-styled grid that builds typed, bound columns from field descriptions, exports its
 * visible cells to a semicolon-separated file, and draws its own one-pixel outer border. The
 * constructor sets the cell styles, then creates the border edges, the export command and the two
 * menus. The command must exist before either menu, because each menu wraps it in an item. The
 * export can be started from a right-click menu or from a menu on the top-left header cell. Adding
 * or removing rows re-evaluates whether the command is enabled, and key events from cell editing
 * controls are relayed to the grid's own key handlers.
 */
using System;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;

using ComponentFactory.Krypton.Toolkit;

using GallaTor.Extensions;
using GallaTor.UI.Core;

namespace GallaTor.Winforms.Krypton.Controls
{
    public sealed class DataGridView : KryptonDataGridView
    {
        /// <summary>
        /// One dialog is reused for every export and is disposed with the grid.
        /// </summary>
        private readonly SaveFileDialog _dialSaveFile;
        /// <summary>
        /// The menu built by CreateTopLeftMenu, which TopLeftAddHeading and TopLeftAddMenuItems
        /// extend.
        /// </summary>
        private KryptonContextMenu _menuTopLeft;
        private KryptonContextMenu _ctxMenu;
        /// <summary>
        /// The top-left menu currently in effect. When it is null, no icon is painted, the tooltip
        /// is empty and clicking the corner shows nothing.
        /// </summary>
        private KryptonContextMenu _topLeftContextMenu;
        private bool _disableTopLeftMenu;
        /// <summary>
        /// A single command shared by the items in both menus, so enabling or disabling it affects
        /// both menus at once.
        /// </summary>
        private KryptonCommand _cdExporterFichierCsv;
        /// <summary>
        /// Visibility flag for the four edges drawn by this class. The base HideOuterBorders is
        /// forced to true once the property is set.
        /// </summary>
        private bool _hideOuterBorders = false;
        /// <summary>
        /// Re-entry guard for MajAfficheExternalBorders.
        /// </summary>
        private bool _majBordersRunning;
        /// <summary>
        /// Union of the three right alignments, so a single bitwise AND tests for any right
        /// alignment.
        /// </summary>
        private const DataGridViewContentAlignment ANY_RIGHT = ((DataGridViewContentAlignment)((DataGridViewContentAlignment.TopRight | DataGridViewContentAlignment.MiddleRight) 
                        | DataGridViewContentAlignment.BottomRight));
        private const DataGridViewContentAlignment ANY_CENTER = ((DataGridViewContentAlignment)((DataGridViewContentAlignment.TopCenter | DataGridViewContentAlignment.MiddleCenter) 
                        | DataGridViewContentAlignment.BottomCenter));

        /// <summary>
        /// Order matters here: CreateCommands must run before both menu builders, because
        /// CreateMenuItem throws on a null command.
        /// </summary>
        public DataGridView()
        {
            _dialSaveFile = new SaveFileDialog();

            DefaultCellStyle = GetDefaultCellStyle(FieldColorStyle.Defaut);
            AlternatingRowsDefaultCellStyle = GetAlternatingCellStyle();
            // Columns are expected to come from GenerateColumns rather than from the bound data
            // source.
            AutoGenerateColumns = false;
            AllowUserToResizeRows = false;
            // Takes the base border setting as the starting value, before the edges are created
            // with it.
            _hideOuterBorders = base.HideOuterBorders;

            // _topLeftContextMenu is still null at this point, so the tooltip starts empty.
            // CreateTopLeftMenu sets it again later through TopLeftContextMenu.
            MajTopLeftHeaderCell();
            CreateExternalBorders();
            CreateCommands();
            CreateTopLeftMenu();
            CreateMenuContextuel();
        }

        /// <summary>
        /// Area covered by the cells plus any visible scroll bar. For example, a 200x100 display
        /// rectangle with a visible 17-pixel vertical bar gives 217x100.
        /// </summary>
        public Rectangle DataGridViewRectangle
        {
            get 
            { 
                var rect = DisplayRectangle; 
                if (HorizontalScrollBar.Visible) 
                    rect.Height += HorizontalScrollBar.Height; 
                if (VerticalScrollBar.Visible) 
                    rect.Width += VerticalScrollBar.Width; 
                return rect; 
            }
        }

        /// <summary>
        /// Raises CellFormatting for any value and style and returns the event arguments, so the
        /// caller can read back the value and style that the handlers produced.
        /// </summary>
        internal DataGridViewCellFormattingEventArgs OnCellFormatting(int columnIndex, int rowIndex, object val, Type formattedValueType, DataGridViewCellStyle cellStyle)
        {
            var e = new DataGridViewCellFormattingEventArgs(columnIndex, rowIndex, val, formattedValueType, cellStyle);
            OnCellFormatting(e);
            return e;
        }

        /// <summary>
        /// Each change in row count re-evaluates whether the export command is enabled.
        /// </summary>
        protected override void OnRowsAdded(DataGridViewRowsAddedEventArgs e)
        {
            base.OnRowsAdded(e);
            MajCommands();
        }

        protected override void OnRowsRemoved(DataGridViewRowsRemovedEventArgs e)
        {
            base.OnRowsRemoved(e);
            MajCommands();
        }

        /// <summary>
        /// In design mode, this and the three binding notifications below skip the base handling,
        /// so changes made in the designer do not trigger data binding.
        /// </summary>
        protected override void OnAutoGenerateColumnsChanged(EventArgs e)
        {
            if (!DesignMode)
                base.OnAutoGenerateColumnsChanged(e);
        }
        
        protected override void OnDataMemberChanged(EventArgs e)
        {
            if (!DesignMode)
                base.OnDataMemberChanged(e);
        }

        protected override void OnDataSourceChanged(EventArgs e)
        {
            if (!DesignMode)
                base.OnDataSourceChanged(e);
        }

        protected override void OnBindingContextChanged(EventArgs e)
        {
            if (!DesignMode)
                base.OnBindingContextChanged(e);
        }

        #region Génération des colonnes

        /// <summary>
        /// Appends one column per field after any existing columns. A null collection does nothing.
        /// </summary>
        public void GenerateColumns(DataFieldInfoCollection fields)
        {
            if (fields == null)
                return;
            AutoGenerateColumns = false;

            foreach (var inf in fields)
            {
                DataGridViewColumn col;

                switch (inf.FieldVisualType)
                {
                    case FieldVisualType.CheckBox:
                        col = new DataGridViewCheckBoxColumn();
                        break;
                    // Combo items are bound through their Description and Id members, so each item
                    // in ComboDataSource must expose both.
                    case FieldVisualType.ComboBox:
                        col = new DataGridViewComboBoxColumn();
                        var combo = (DataGridViewComboBoxColumn)col;
                        combo.DataSource = inf.ComboDataSource;
                        combo.DisplayMember = "Description";
                        combo.ValueMember = "Id";
                        break;
                    case FieldVisualType.DateTextBox:                        
                        col = new KryptonDataGridViewDateTimePickerColumn();
                        break;
                    case FieldVisualType.Image:
                        col = new DataGridViewImageColumn(false);
                        break;
                    case FieldVisualType.Icon:
                        col = new DataGridViewIconColumn();
                        break;                    
                    case FieldVisualType.DecimalTextBox:
                        col = new DataGridViewDecimalTextBoxColumn();
                        break;                    
                    case FieldVisualType.TextBox:
                        col = new DataGridViewTextBoxColumn();
                        break;
                    default:
                        col = new DataGridViewTextBoxColumn();
                        break;
                }                

                // The name is built from the bound member, so DataMember "Nom" gives the column
                // "col_Nom". Two fields with the same member give two columns with the same name.
                col.Name = "col_" + inf.DataMember;
                col.HeaderText = inf.Titre;
                col.ReadOnly = inf.ReadOnly;
                col.Frozen = inf.Frozen;
                // A width of zero or more fixes both the width and the minimum width. A negative
                // width, such as -1, lets the column size itself to its header instead.
                if (inf.Width >= 0)
                {
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet;
                    col.Width = inf.Width;
                    col.MinimumWidth = inf.Width;
                }
                else
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader;
                col.DataPropertyName = inf.DataMember;

                switch (inf.SortMode)
                {
                    case FieldSortMode.NotSortable:
                        col.SortMode = DataGridViewColumnSortMode.NotSortable;
                        break;
                    case FieldSortMode.Automatic:
                        col.SortMode = DataGridViewColumnSortMode.Automatic;
                        break;                    
                    case FieldSortMode.Programmatic:
                        col.SortMode = DataGridViewColumnSortMode.Programmatic;
                        break;
                    default:
                        // Any sort mode outside the three known values stops generation with an
                        // exception. Columns already added stay in the grid.
                        throw new InvalidOperationException(WelveLor_Controls.DataGridView_GenerateColumns_InvalidOperationException.ToFormatInvariant(inf.SortMode));
                }

                // Each column gets its own new style, whose background colour is taken from the
                // field's ColorStyle.
                col.DefaultCellStyle = GetDefaultCellStyle(inf.ColorStyle);

                Columns.Add(col);
            }            
        }       

        /// <summary>
        /// Removes every column, including any that were not generated, before setting the
        /// auto-generate mode.
        /// </summary>
        public void ClearGeneratedColumns(bool bAutoGenerateColumns)
        {
            Columns.Clear();
            AutoGenerateColumns = bAutoGenerateColumns;
        }

        #endregion

        #region Export vers fichier Csv

        /// <summary>
        /// Returns the chosen path, or an empty string when the dialog is not confirmed. Callers
        /// treat the empty string as a cancel.
        /// </summary>
        private string ChooseFileToSave(string startDir, string startName, string filter, string defautExt, string titre)
        {
            // config filtre de fichier
            _dialSaveFile.AddExtension = true;
            _dialSaveFile.AutoUpgradeEnabled = true;
            _dialSaveFile.CheckFileExists = true;
            _dialSaveFile.DefaultExt = defautExt;
            _dialSaveFile.Filter = filter;
            _dialSaveFile.InitialDirectory = startDir;
            _dialSaveFile.FileName = startName;
            _dialSaveFile.CreatePrompt = false;
            _dialSaveFile.CheckFileExists = false;
            _dialSaveFile.Title = titre;
            var res = _dialSaveFile.ShowDialog();
            if (res != DialogResult.OK)
                return string.Empty;
            return _dialSaveFile.FileName;
        }

        /// <summary>
        /// Writes a header line of visible column titles, then one line per data row. Every field
        /// is followed by ';', so each line ends with a separator.
        /// </summary>
        private void ExportFichierCsv()
        {
            // choix du fichier
            var nomFichier = ChooseFileToSave(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "export.csv", "csv|*.csv", "csv", WelveLor_Controls.DataGridView_ExportFichierCsv_Titel);
            if (string.IsNullOrEmpty(nomFichier))
                return;

            var sb = new StringBuilder();

            // Column Header                        
            foreach (DataGridViewColumn col in Columns)
            {
                if (col.Visible)
                    sb.Append(col.HeaderText + ';');
            }            

            // Column content
            foreach (DataGridViewRow row in Rows)
            {
                // The new-row placeholder is not data.
                if (row.IsNewRow)
                    continue;
                sb.AppendLine();
                foreach (DataGridViewCell cell in row.Cells)
                {
                    if (cell.Visible)
                    {
                        // Formatted values are used rather than raw values, so the file holds what
                        // the grid displays.
                        var content = cell.FormattedValue.ToString();
                        // Boolean text is replaced with the Vrai and Faux strings from
                        // WelveLor_Controls, so a check box cell is written as that word instead
                        // of True or False.
                        if (content == "True")
                            content = WelveLor_Controls.DataGridView_ExportFichierCsv_Vrai;
                        if (content == "False")
                            content = WelveLor_Controls.DataGridView_ExportFichierCsv_Faux;
                        // For example, "1 234,50" formatted with a non-breaking space as the group
                        // separator is written as "1234,50".
                        content = content.Replace(char.ConvertFromUtf32(160), ""); // supprime tous les espaces insécables
                        content = content.Replace(';', '¤'); // Remplacement des ';' pour ne pas perturber la lecture du fichier csv avec un logiciel type Excel
                        sb.Append(content);
                        sb.Append(';');
                    }
                }
            }

            // Speichern in Datei
            if (File.Exists(nomFichier))
                File.Delete(nomFichier);
            File.AppendAllText(nomFichier, sb.ToString(), Encoding.UTF8);

            // The completion message includes the path of the written file.
            UserMessage.MessageInformation(WelveLor_Controls.DataGridView_ExportFichierCsv_ExportTermine_Titel, WelveLor_Controls.DataGridView_ExportFichierCsv_ExportTermine_Message, nomFichier);
        }

        #endregion        

        #region Menu Contextuel

        /// <summary>
        /// When true, a right click no longer opens the export menu.
        /// </summary>
        public bool DisableContextMenu { get; set; }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            if (e == null)
                throw new ArgumentNullException("e");

            base.OnMouseClick(e);

            // The menu opens for right clicks that reach OnMouseClick and is anchored to the grid
            // itself.
            if (e.Button == MouseButtons.Right && DisableContextMenu == false)
                _ctxMenu.Show(this);
        }

        /// <summary>
        /// Builds a new menu holding only the heading and the export item, so items added earlier
        /// with ContextAddHeading or ContextAddMenuItems are no longer shown.
        /// </summary>
        public void ResetMenuContextuel()
        {
            CreateMenuContextuel();
        }

        private void CreateMenuContextuel()
        {
            using (var items = new KryptonContextMenuItems())
            {
                var menu = CreateMenuItem(_cdExporterFichierCsv);
                items.Items.Add(menu);
                _ctxMenu = new KryptonContextMenu();
                ContextAddHeading(WelveLor_Controls.DataGridView_CreateMenuContextuel_ExporterLesDonnees);
                ContextAddMenuItems(items);
            }
        }

        /// <summary>
        /// Appends to whichever menu is current, so anything added before ResetMenuContextuel is
        /// dropped by the reset.
        /// </summary>
        public void ContextAddHeading(string texte)
        {
            var heading = new KryptonContextMenuHeading(texte);
            _ctxMenu.Items.Add(heading);
        }

        public void ContextAddMenuItems(KryptonContextMenuItems menuItems)
        {
            _ctxMenu.Items.Add(menuItems);
        }

        #endregion

        #region En-tête de grille

        /// <summary>
        /// Switching the menu on or off goes through TopLeftContextMenu, so the tooltip and the
        /// header icon are updated with it.
        /// </summary>
        public bool DisableTopLeftMenu
        {
            get { return _disableTopLeftMenu; }
            set
            {
                _disableTopLeftMenu = value;
                TopLeftContextMenu = _disableTopLeftMenu ? null : _topLeftContextMenu;
            }
        }

        /// <summary>
        /// Column and row index -1 together identify the top-left header cell.
        /// </summary>
        protected override void OnCellMouseDown(DataGridViewCellMouseEventArgs e)
        {
            if (e == null)
                throw new ArgumentNullException("e");

            if (e.ColumnIndex == -1 & e.RowIndex == -1)
            {
                TopLeftHeaderCellMouseDown(e);
                // With MultiSelect on, the base handling of the corner click is skipped, so only
                // the menu reacts. Otherwise both the menu and the base behaviour run.
                if (!MultiSelect)
                    base.OnCellMouseDown(e);
            }
            else
            {
                base.OnCellMouseDown(e);
            }
        }        

        /// <summary>
        /// For the top-left cell, when a menu is active, the cell is painted normally and the menu
        /// icon is drawn over it at (2,2), 16x16. Handled then stops the default painting, which
        /// would cover the icon.
        /// </summary>
        protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e)
        {
            if (e == null)
                throw new ArgumentNullException("e");

            // En-tête menu contextuel
            if (_topLeftContextMenu != null && e.ColumnIndex == -1 & e.RowIndex == -1)
            {
                e.Paint(e.CellBounds, DataGridViewPaintParts.All);
                e.Graphics.DrawImage(WelveLor_Controls.Open_Context, new Rectangle(2, 2, 16, 16));
                e.Handled = true;
                return;
            }

            base.OnCellPainting(e);
        }

        /// <summary>
        /// Refresh repaints the grid, so the icon in OnCellPainting appears or disappears together
        /// with the tooltip.
        /// </summary>
        private void MajTopLeftHeaderCell()
        {
            TopLeftHeaderCell.ToolTipText = _topLeftContextMenu == null ? string.Empty : WelveLor_Controls.DataGridView_MajTopLeftHeaderCell_AccederAuMenu;
            Refresh();
        }

        /// <summary>
        /// Converts the click location to screen coordinates for Show. Nothing happens when no menu
        /// is active.
        /// </summary>
        private void TopLeftHeaderCellMouseDown(DataGridViewCellMouseEventArgs e)
        {
            if (_topLeftContextMenu == null)
                return;
            var screenRect = PointToScreen(e.Location);
            _topLeftContextMenu.Show(this, screenRect);
        }

        /// <summary>
        /// Write-only property. Every assignment updates the tooltip and repaints the grid.
        /// </summary>
        private KryptonContextMenu TopLeftContextMenu
        {
            set
            {
                _topLeftContextMenu = value;
                MajTopLeftHeaderCell();
            }
        }

        public void ResetTopLeftMenu()
        {
            CreateTopLeftMenu();
        }

        /// <summary>
        /// Rebuilding re-enables the menu: the disable flag is cleared and the new menu becomes the
        /// active one.
        /// </summary>
        private void CreateTopLeftMenu()
        {
            using (var items = new KryptonContextMenuItems())
            {
                var menu = CreateMenuItem(_cdExporterFichierCsv);
                items.Items.Add(menu);
                _menuTopLeft = new KryptonContextMenu();
                TopLeftAddHeading(WelveLor_Controls.DataGridView_CreateTopLeftMenu_ExporterLesDonnees);
                TopLeftAddMenuItems(items);
                _disableTopLeftMenu = false;
                TopLeftContextMenu = _menuTopLeft;
            }
        }

        /// <summary>
        /// Adds to the built menu even while the top-left menu is disabled.
        /// </summary>
        public void TopLeftAddHeading(string texte)
        {
            var heading = new KryptonContextMenuHeading(texte);
            _menuTopLeft.Items.Add(heading);
        }

        public void TopLeftAddMenuItems(KryptonContextMenuItems menuItems)
        {
            _menuTopLeft.Items.Add(menuItems);
        }

        #endregion

        #region Commands

        /// <summary>
        /// Rows.Count includes the new-row placeholder when users can add rows, so a grid with no
        /// data still counts one row in that case.
        /// </summary>
        private void MajCommands()
        {
            _cdExporterFichierCsv.Enabled = Rows.Count > 0;
        }

        private void CreateCommands()
        {
            _cdExporterFichierCsv = new KryptonCommand { Text = WelveLor_Controls.DataGridView_CreateCommands_VersFichierTexteCsv };
            // Running the command from either menu leads to ExportFichierCsv.
            _cdExporterFichierCsv.Execute += CdExporterFichierCsv_Execute;
            MajCommands();
        }

        /// <summary>
        /// Copies the command's current text into the item and links the item to the command, which
        /// drives the item's Execute.
        /// </summary>
        private static KryptonContextMenuItem CreateMenuItem(KryptonCommand command)
        {
            if (command == null)
                throw new ArgumentNullException("command");

            var menu = new KryptonContextMenuItem(command.Text);
            menu.KryptonCommand = command;
            return menu;
        }

        private void CdExporterFichierCsv_Execute(object sender, EventArgs e)
        {
            ExportFichierCsv();
        }

        #endregion       

        #region MaskedTextBox

        /// <summary>
        /// The editing control can be reused from one cell to the next. Removing the handlers
        /// before adding them keeps each handler attached only once.
        /// </summary>
        protected override void OnEditingControlShowing(DataGridViewEditingControlShowingEventArgs e)
        {
            if (e == null)
                throw new ArgumentNullException("e");

            // Désinscription
            e.Control.KeyDown -= Control_KeyDown;
            e.Control.KeyPress -= Control_KeyPress;
            e.Control.KeyUp -= Control_KeyUp;

            // Inscription
            e.Control.KeyDown += Control_KeyDown;
            e.Control.KeyPress += Control_KeyPress;
            e.Control.KeyUp += Control_KeyUp;

            base.OnEditingControlShowing(e);
        }

        /// <summary>
        /// Raises the grid's own KeyDown with the same arguments, so the grid's listeners also see
        /// keys typed in a cell editor. KeyPress and KeyUp below are relayed the same way.
        /// </summary>
        private void Control_KeyDown(object sender, KeyEventArgs e)
        {
            OnKeyDown(e);
        }

        private void Control_KeyPress(object sender, KeyPressEventArgs e)
        {
            OnKeyPress(e);
        }

        private void Control_KeyUp(object sender, KeyEventArgs e)
        {
            OnKeyUp(e);
        }

        #endregion

        #region Bordures

        /// <summary>
        /// Setting this always forces the base border to hidden and shows or hides this class's
        /// four edges according to the value.
        /// </summary>
        public bool HideOuterBorders
        {
            get { return _hideOuterBorders; }
            set
            {
                _hideOuterBorders = value;
                base.HideOuterBorders = true;
                MajAfficheExternalBorders();
            }
        }

        /// <summary>
        /// Builds four one-pixel edges around the grid. For a 217x117 rectangle: the top edge is at
        /// (0,0) and 216 wide, the right edge is at (216,0) and 116 high, the bottom edge is at
        /// (0,116) and 216 wide, and the left edge is at (0,0) and 116 high.
        /// </summary>
        private void CreateExternalBorders()
        {
            var rect = DataGridViewRectangle;

            var ptNorthWest = new Point(0, 0);
            var ptNorthEast = new Point(rect.Width - 1, 0);
            var ptSouthWest = new Point(0, rect.Height - 1);
            var ptSouthEast = new Point(rect.Width - 1, rect.Height - 1);

            var top = new KryptonBorderEdge
            {
                AutoSize = false,
                Location = ptNorthWest,
                Height = 1,
                Width = ptNorthEast.X,
                Orientation = Orientation.Horizontal,
                Anchor = AnchorStyles.Left | AnchorStyles.Top | AnchorStyles.Right,
                Name = "kbdTop",
                Visible = !_hideOuterBorders
            };

            var right = new KryptonBorderEdge
            {
                AutoSize = false,
                Location = ptNorthEast,
                Height = ptSouthEast.Y,
                Width = 1,
                Orientation = Orientation.Vertical,
                Anchor = AnchorStyles.Right | AnchorStyles.Top | AnchorStyles.Bottom,
                Name = "kbdRight",
                Visible = !_hideOuterBorders
            };

            var bottom = new KryptonBorderEdge
            {
                AutoSize = false,
                Location = ptSouthWest,
                Height = 1,
                Width = ptSouthEast.X,
                Orientation = Orientation.Horizontal,
                Anchor = AnchorStyles.Left | AnchorStyles.Bottom | AnchorStyles.Right,
                Name = "kbdBottom",
                Visible = !_hideOuterBorders
            };

            var left = new KryptonBorderEdge
            {
                AutoSize = false,
                Location = ptNorthWest,
                Height = ptSouthWest.Y,
                Width = 1,
                Orientation = Orientation.Vertical,
                Anchor = AnchorStyles.Left | AnchorStyles.Top | AnchorStyles.Bottom,
                Name = "kbdLeft",
                Visible = !_hideOuterBorders
            };

            // The edges are child controls of the grid, and their names are the keys
            // MajAfficheExternalBorders uses to find them again.
            var controls = Controls;
            controls.Add(top);
            controls.Add(right);
            controls.Add(bottom);
            controls.Add(left);
            MajAfficheExternalBorders();
        }

        /// <summary>
        /// Recomputes the edge positions and visibility from the current rectangle, using the same
        /// geometry as CreateExternalBorders.
        /// </summary>
        private void MajAfficheExternalBorders()
        {
            // A nested call made while an update is running returns at once.
            if (_majBordersRunning)
                return;
            _majBordersRunning = true;

            var rect = DataGridViewRectangle;

            var ptNorthWest = new Point(0, 0);
            var ptNorthEast = new Point(rect.Width - 1, 0);
            var ptSouthWest = new Point(0, rect.Height - 1);
            var ptSouthEast = new Point(rect.Width - 1, rect.Height - 1);

            var controls = Controls;
            var top = (KryptonBorderEdge)controls["kbdTop"];
            var right = (KryptonBorderEdge)controls["kbdRight"];
            var bottom = (KryptonBorderEdge)controls["kbdBottom"];
            var left = (KryptonBorderEdge)controls["kbdLeft"];
            // If any of the four edges can no longer be found by name, none of them is changed.
            if (!(top == null || right == null || bottom == null || left == null))
            {
                top.Location = ptNorthWest;
                top.Height = 1;
                top.Width = ptNorthEast.X;
                top.Visible = !_hideOuterBorders;

                right.Location = ptNorthEast;
                right.Height = ptSouthEast.Y;
                right.Width = 1;
                right.Visible = !_hideOuterBorders;

                bottom.Location = ptSouthWest;
                bottom.Height = 1;
                bottom.Width = ptSouthEast.X;
                bottom.Visible = !_hideOuterBorders;

                left.Location = ptNorthWest;
                left.Height = ptSouthWest.Y;
                left.Width = 1;
                left.Visible = !_hideOuterBorders;
            }

            _majBordersRunning = false;
        }

        #endregion 

        #region Styles / utilitaires de conversion

        /// <summary>
        /// Returns a new style on each call, with a shared font and selection colours. Values
        /// outside the listed colour styles fall back to the same background as Defaut.
        /// </summary>
        private static DataGridViewCellStyle GetDefaultCellStyle(FieldColorStyle eColorStyle)
        {
            var defaut = new DataGridViewCellStyle
            {
                Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0),
                SelectionBackColor = Color.FromArgb(49, 105, 198),
                SelectionForeColor = Color.White
            };

            switch (eColorStyle)
            {
                case FieldColorStyle.Vert:
                    defaut.BackColor = Color.FromArgb(181, 230, 29);
                    break;
                case FieldColorStyle.Jaune:
                    defaut.BackColor = Color.FromArgb(236, 236, 0);
                    break;
                case FieldColorStyle.Violet:
                    defaut.BackColor = Color.FromArgb(235, 215, 255);
                    break;
                case FieldColorStyle.Rose:
                    defaut.BackColor = Color.FromArgb(255, 217, 255);
                    break;
                case FieldColorStyle.Gris:
                    defaut.BackColor = Color.FromArgb(224, 224, 224);
                    break;
                case FieldColorStyle.Brun:
                    defaut.BackColor = Color.FromArgb(255, 219, 108);
                    break;
                case FieldColorStyle.Defaut:
                    defaut.BackColor = Color.FromArgb(181, 215, 254);
                    break;                
                default:
                    defaut.BackColor = Color.FromArgb(181, 215, 254);
                    break;
            }
            return defaut;
        }

        /// <summary>
        /// Alternate rows get a white background with the same font and selection colours as the
        /// default style.
        /// </summary>
        private static DataGridViewCellStyle GetAlternatingCellStyle()
        {
            var defaut = new DataGridViewCellStyle
            {
                BackColor = Color.White,
                SelectionBackColor = Color.FromArgb(49, 105, 198),
                SelectionForeColor = Color.White,
                Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0)
            };

            return defaut;
        }

        /// <summary>
        /// Releases the menus, the dialog and the command created by this grid before the base
        /// cleanup runs.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_menuTopLeft != null)
                    _menuTopLeft.Dispose();
                if (_ctxMenu != null)
                    _ctxMenu.Dispose();
                if (_dialSaveFile != null)
                    _dialSaveFile.Dispose();
                if (_cdExporterFichierCsv != null)
                    _cdExporterFichierCsv.Dispose();

            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Right is tested before center, and anything else maps to Left. For example, MiddleCenter
        /// gives Center, BottomRight gives Right, and NotSet (0) gives Left.
        /// </summary>
        internal static HorizontalAlignment TranslateAlignment(DataGridViewContentAlignment align)
        {
            if ((align & ANY_RIGHT) != 0)
                return HorizontalAlignment.Right;
            
            if ((align & ANY_CENTER) != 0)
                return HorizontalAlignment.Center;
            
            return HorizontalAlignment.Left;
        }

        #endregion        
    }    
}
