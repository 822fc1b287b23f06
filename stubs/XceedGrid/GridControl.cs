// Stand-in for the Xceed Grid library: the grid control, written from the callers in this project. The
// rows and cells are the model; a DataGridView hosted in the control shows them, one view row per data
// row and a last view row for the insertion row, and hands the user's edits back to the model.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Xceed.Grid.Collections;
using Xceed.Grid.Editors;
using Xceed.Utils;

namespace Xceed.Grid
{
    public class GridControl : Control, ISupportInitialize
    {
        private readonly GridView view;
        private readonly ColumnList columns;
        private readonly ColumnList sortedColumns;
        private readonly DataRowList dataRows;
        private readonly RowList fixedHeaderRows;
        private readonly RowList footerRows;
        private readonly List<DataRow> selectedRows = new List<DataRow>();
        private readonly GridElement fixedColumnSplitter = new GridElement();
        private readonly VisualGridElement rowSelectorPane = new VisualGridElement();
        private readonly VisualGridElementStyle selectionVisualStyle = new VisualGridElementStyle();
        private readonly DataGridViewCellStyle insertionStyle = new DataGridViewCellStyle();
        private DataRow dataRowTemplate;
        private int initializing;
        private int syncing;
        private bool insertionBegun;
        private readonly HashSet<string> typedFields = new HashSet<string>();
        private int lastViewRow = -1;

        public GridControl()
        {
            view = new GridView(this)
            {
                Dock = DockStyle.Fill,
                AllowUserToAddRows = false,
                AllowUserToDeleteRows = false,
                AllowUserToOrderColumns = false,
                AutoGenerateColumns = false,
                SelectionMode = DataGridViewSelectionMode.RowHeaderSelect,
                RowHeadersWidth = 24,
                BackgroundColor = SystemColors.Window,
            };
            columns = new ColumnList(this);
            sortedColumns = new ColumnList(null);
            dataRows = new DataRowList(this);
            fixedHeaderRows = new RowList(this);
            footerRows = new RowList(this);
            rowSelectorPane.Changed = delegate { view.RowHeadersVisible = rowSelectorPane.Visible; };
            view.CellValueChanged += OnViewCellValueChanged;
            view.CellBeginEdit += OnViewCellBeginEdit;
            view.CurrentCellDirtyStateChanged += OnViewDirtyStateChanged;
            view.CurrentCellChanged += OnViewCurrentCellChanged;
            view.SelectionChanged += OnViewSelectionChanged;
            view.CellMouseEnter += OnViewCellMouseEnter;
            view.ColumnWidthChanged += OnViewColumnWidthChanged;
            view.EditingControlShowing += OnViewEditingControlShowing;
            view.DataError += delegate(object sender, DataGridViewDataErrorEventArgs e) { e.ThrowException = false; };
            view.Leave += delegate { CommitInsertionRow(); };
            Controls.Add(view);
        }

        public ColumnList Columns { get { return columns; } }
        public ColumnList SortedColumns { get { return sortedColumns; } }
        public DataRowList DataRows { get { return dataRows; } }
        public RowList FixedHeaderRows { get { return fixedHeaderRows; } }
        public RowList FooterRows { get { return footerRows; } }
        /// <summary>
        /// Its Visible is stored with no Changed callback, so setting it changes nothing shown. The
        /// view draws no fixed-column splitter.
        /// </summary>
        public GridElement FixedColumnSplitter { get { return fixedColumnSplitter; } }
        public VisualGridElement RowSelectorPane { get { return rowSelectorPane; } }
        public VisualGridElementStyle SelectionVisualStyle { get { return selectionVisualStyle; } }
        /// <summary>
        /// AllowCellNavigation and OverrideUIStyle are only stored. Cells stay navigable one by one
        /// whatever AllowCellNavigation holds, where Xceed's grid set to false moves by whole rows.
        /// </summary>
        public bool AllowCellNavigation { get; set; }
        public bool OverrideUIStyle { get; set; }
        /// <summary>
        /// Stored only, also when ApplyStyleSheet sets them. The view keeps the active selection
        /// colours after it loses the focus, unlike Xceed's grid, which switches to these.
        /// </summary>
        public Color InactiveSelectionBackColor { get; set; }
        public Color InactiveSelectionForeColor { get; set; }

        public DataRow DataRowTemplate
        {
            get { return dataRowTemplate; }
            set { dataRowTemplate = value; dataRowTemplate.Grid = this; }
        }

        public bool SingleClickEdit
        {
            get { return view.EditMode == DataGridViewEditMode.EditOnEnter; }
            set { view.EditMode = value ? DataGridViewEditMode.EditOnEnter : DataGridViewEditMode.EditOnKeystrokeOrF2; }
        }

        /// <summary>
        /// ForcedVertical maps to ScrollBars.Vertical, and a DataGridView shows that bar only when
        /// the rows overflow, so it is not forced. The getter reports ForcedVertical for every view
        /// setting other than Both.
        /// </summary>
        public GridScrollBars ScrollBars
        {
            get { return view.ScrollBars == System.Windows.Forms.ScrollBars.Both ? GridScrollBars.Both : GridScrollBars.ForcedVertical; }
            set { view.ScrollBars = value == GridScrollBars.Both ? System.Windows.Forms.ScrollBars.Both : System.Windows.Forms.ScrollBars.Vertical; }
        }

        public BorderStyle BorderStyle
        {
            get { return view.BorderStyle; }
            set { view.BorderStyle = value; }
        }

        public Color SelectionBackColor
        {
            get { return view.DefaultCellStyle.SelectionBackColor; }
            set { view.DefaultCellStyle.SelectionBackColor = value; }
        }

        public Color SelectionForeColor
        {
            get { return view.DefaultCellStyle.SelectionForeColor; }
            set { view.DefaultCellStyle.SelectionForeColor = value; }
        }

        /// <summary>The data rows that hold a selected cell, or whose row header was clicked.</summary>
        public ReadOnlyCollection<Row> SelectedRows
        {
            get { return selectedRows.Cast<Row>().ToList().AsReadOnly(); }
        }

        public Row CurrentRow
        {
            get { return view.CurrentCell == null ? null : RowAt(view.CurrentCell.RowIndex); }
        }

        internal bool Initializing { get { return initializing > 0; } }

        public event AddingDataRowEventHandler AddingDataRow;
        public event EventHandler DataRowsChanged;

        public void BeginInit()
        {
            initializing++;
        }

        public void EndInit()
        {
            initializing--;
            ColumnsChanged();
        }

        /// <summary>
        /// Only the grid style, column manager row, row selector pane, the first two DataRows
        /// styles and FixedFooter (used for the insertion row) are taken. FixedHeader, GridHeader,
        /// GridFooter, GroupByRow, GroupMargin, GroupManagerRow and any DataRows style past the
        /// second are ignored, though Xceed's grid applies them all. Empty colours and a null font
        /// leave the view's value as it was.
        /// </summary>
        public void ApplyStyleSheet(StyleSheet styleSheet)
        {
            GridStyle grid = styleSheet.Grid;
            view.BorderStyle = grid.BorderStyle;
            if (!grid.BackColor.IsEmpty)
                view.BackgroundColor = grid.BackColor;
            ApplyStyle(view.DefaultCellStyle, grid);
            view.DefaultCellStyle.SelectionBackColor = grid.SelectionBackColor;
            view.DefaultCellStyle.SelectionForeColor = grid.SelectionForeColor;
            InactiveSelectionBackColor = grid.InactiveSelectionBackColor;
            InactiveSelectionForeColor = grid.InactiveSelectionForeColor;
            if (!grid.GridLineColor.IsEmpty)
                view.GridColor = grid.GridLineColor;
            view.EnableHeadersVisualStyles = false;
            ApplyStyle(view.ColumnHeadersDefaultCellStyle, styleSheet.ColumnManagerRow);
            ApplyStyle(view.RowHeadersDefaultCellStyle, styleSheet.RowSelectorPane);
            if (styleSheet.DataRows.Count > 0)
                ApplyStyle(view.RowsDefaultCellStyle, styleSheet.DataRows[0]);
            if (styleSheet.DataRows.Count > 1)
                ApplyStyle(view.AlternatingRowsDefaultCellStyle, styleSheet.DataRows[1]);
            ApplyStyle(insertionStyle, styleSheet.FixedFooter);
            ShowRows();
        }

        private static void ApplyStyle(DataGridViewCellStyle target, GridElementStyle style)
        {
            if (!style.BackColor.IsEmpty)
                target.BackColor = style.BackColor;
            if (!style.ForeColor.IsEmpty)
                target.ForeColor = style.ForeColor;
            if (style.Font != null)
                target.Font = style.Font;
        }

        protected override void OnBackColorChanged(EventArgs e)
        {
            view.BackgroundColor = BackColor;
            base.OnBackColorChanged(e);
        }

        internal void RaiseKeyDown(KeyEventArgs e)
        {
            OnKeyDown(e);
        }

        private InsertionRow Insertion
        {
            get { return footerRows.OfType<InsertionRow>().FirstOrDefault(); }
        }

        private Row RowAt(int viewRow)
        {
            if (viewRow < 0)
                return null;
            if (viewRow < dataRows.Count)
                return dataRows[viewRow];
            return viewRow == dataRows.Count ? Insertion : null;
        }

        private int ViewRowOf(CellRow row)
        {
            DataRow dataRow = row as DataRow;
            if (dataRow != null)
                return dataRows.IndexOf(dataRow);
            return row == Insertion ? dataRows.Count : -1;
        }

        // ---- model to view ----

        /// <summary>Makes the view's columns again from the grid's columns, then its rows.</summary>
        internal void ColumnsChanged()
        {
            if (initializing > 0)
                return;
            Syncing(delegate
            {
                LeaveCurrentCell();
                view.Columns.Clear();
                foreach (Column column in columns.Where(c => c.FieldName != null).OrderBy(c => c.VisibleIndex))
                    view.Columns.Add(CreateViewColumn(column));
                view.ColumnHeadersVisible = fixedHeaderRows.OfType<ColumnManagerRow>().Any();
                view.AllowUserToResizeColumns = fixedHeaderRows.OfType<ColumnManagerRow>().Any(r => r.AllowColumnResize);
            });
            ShowRows();
        }

        /// <summary>Shows a change of one column: in place where the view column stays of its kind.</summary>
        internal void ColumnChanged(Column column)
        {
            DataGridViewColumn viewColumn = column.FieldName == null ? null : view.Columns[column.FieldName];
            if (initializing > 0 || viewColumn == null || viewColumn.GetType() != CreateViewColumn(column).GetType())
            {
                ColumnsChanged();
                return;
            }
            Quietly(delegate
            {
                viewColumn.HeaderText = column.Title ?? column.FieldName;
                viewColumn.Width = column.Width;
                viewColumn.Visible = column.Visible;
            });
        }

        /// <summary>Changes the view's values from the model without handing its events back.</summary>
        private void Quietly(MethodInvoker change)
        {
            syncing++;
            try
            {
                change();
            }
            finally
            {
                syncing--;
            }
        }

        /// <summary>Changes the view's rows or columns from the model; no cell begins editing (and takes the focus) meanwhile.</summary>
        private void Syncing(MethodInvoker change)
        {
            DataGridViewEditMode editMode = view.EditMode;
            Quietly(delegate
            {
                view.EditMode = DataGridViewEditMode.EditProgrammatically;
                try
                {
                    change();
                }
                finally
                {
                    view.EditMode = editMode;
                }
            });
        }

        private void LeaveCurrentCell()
        {
            if (view.CurrentCell == null)
                return;
            view.EndEdit();
            view.CurrentCell = null;
        }

        private static DataGridViewColumn CreateViewColumn(Column column)
        {
            DataGridViewColumn viewColumn;
            ComboBoxEditor comboBox = column.CellEditorManager as ComboBoxEditor;
            if (comboBox != null)
            {
                viewColumn = new DataGridViewComboBoxColumn
                {
                    DataSource = comboBox.DataSource,
                    ValueMember = comboBox.ValueMember ?? comboBox.DisplayMember,
                    DisplayMember = comboBox.DisplayMember,
                    DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton,
                };
            }
            else if (column.CellEditorManager is CheckBoxEditor || column.DataType == typeof(bool))
            {
                viewColumn = new DataGridViewCheckBoxColumn();
            }
            else
            {
                viewColumn = new DataGridViewTextBoxColumn { ValueType = column.DataType };
                if (column.NullText != null)
                    viewColumn.DefaultCellStyle.NullValue = column.NullText;
            }
            viewColumn.Name = column.FieldName;
            viewColumn.HeaderText = column.Title ?? column.FieldName;
            viewColumn.Width = column.Width;
            viewColumn.Visible = column.Visible;
            // Header clicks never sort, whatever CanBeSorted or SortDirection hold, unlike Xceed's
            // grid, where a column that can be sorted sorts on a click of its header.
            viewColumn.SortMode = DataGridViewColumnSortMode.NotSortable;
            viewColumn.Tag = column;
            return viewColumn;
        }

        /// <summary>Fills the view's rows from the data rows and the insertion row.</summary>
        private void ShowRows()
        {
            if (initializing > 0 || view.Columns.Count == 0)
                return;
            Syncing(delegate
            {
                LeaveCurrentCell();
                view.Rows.Clear();
                foreach (DataRow row in dataRows)
                    view.Rows.Add(ViewValues(row));
                InsertionRow insertion = Insertion;
                if (insertion != null)
                {
                    int index = view.Rows.Add(ViewValues(insertion));
                    view.Rows[index].DefaultCellStyle = insertionStyle;
                    view.Rows[index].HeaderCell.Value = "*";
                }
                SelectViewRows();
                if (view.IsCurrentCellInEditMode)
                    view.RefreshEdit();
            });
        }

        /// <summary>A row's cell values in the order of the view's columns.</summary>
        private object[] ViewValues(CellRow row)
        {
            object[] values = new object[view.Columns.Count];
            foreach (Cell cell in row.Cells)
            {
                DataGridViewColumn viewColumn = view.Columns[cell.FieldName];
                if (viewColumn != null)
                    values[viewColumn.Index] = cell.Value;
            }
            return values;
        }

        private void FillViewRow(CellRow row, int index)
        {
            object[] values = ViewValues(row);
            for (int i = 0; i < values.Length; i++)
                view.Rows[index].Cells[i].Value = values[i];
            if (view.IsCurrentCellInEditMode && view.CurrentCell.RowIndex == index)
                view.RefreshEdit();
        }

        internal void ShowCellValue(CellRow row, Cell cell)
        {
            int index = ViewRowOf(row);
            DataGridViewColumn viewColumn = view.Columns[cell.FieldName];
            if (index < 0 || index >= view.Rows.Count || viewColumn == null)
                return;
            Quietly(delegate
            {
                view.Rows[index].Cells[viewColumn.Index].Value = cell.Value;
                if (view.IsCurrentCellInEditMode && view.CurrentCell.RowIndex == index && view.CurrentCell.ColumnIndex == viewColumn.Index)
                    view.RefreshEdit();
            });
        }

        internal void ShowRow(DataRow row)
        {
            int index = ViewRowOf(row);
            if (index < 0 || index >= view.Rows.Count)
                return;
            Quietly(delegate
            {
                FillViewRow(row, index);
            });
        }

        private void SelectViewRows()
        {
            view.ClearSelection();
            foreach (DataRow row in selectedRows)
                view.Rows[dataRows.IndexOf(row)].Selected = true;
        }

        // ---- data rows ----

        internal DataRow CreateDataRow()
        {
            DataRow row = new DataRow { Grid = this, Template = dataRowTemplate };
            foreach (Cell cell in row.Cells)
                cell.TemplateCell = dataRowTemplate == null ? null : dataRowTemplate.Cells[cell.FieldName];
            return row;
        }

        internal void DataRowAdded(DataRow row)
        {
            if (view.Columns.Count > 0 && initializing == 0)
            {
                Syncing(delegate
                {
                    view.Rows.Insert(dataRows.Count - 1, 1);
                    FillViewRow(row, dataRows.Count - 1);
                });
            }
            RaiseDataRowsChanged();
        }

        internal void DataRowRemoved(DataRow row, int index)
        {
            row.Grid = null;
            selectedRows.Remove(row);
            if (index < view.Rows.Count)
            {
                Syncing(delegate
                {
                    view.Rows.RemoveAt(index);
                    SelectViewRows();
                });
            }
            RaiseDataRowsChanged();
        }

        internal void DataRowsCleared()
        {
            selectedRows.Clear();
            ShowRows();
            RaiseDataRowsChanged();
        }

        private void RaiseDataRowsChanged()
        {
            if (DataRowsChanged != null)
                DataRowsChanged(this, EventArgs.Empty);
        }

        // ---- insertion row ----

        /// <summary>
        /// Adds the values typed into the insertion row as a new data row, after AddingDataRow, and
        /// empties the insertion row. Nothing is added when no typed value is left.
        /// </summary>
        internal void CommitInsertionRow()
        {
            InsertionRow insertion = Insertion;
            if (insertion == null || !insertionBegun || syncing > 0)
                return;
            if (view.IsCurrentCellInEditMode && view.CurrentCell.RowIndex == dataRows.Count)
                view.EndEdit();
            bool add = typedFields.Any(field => !string.IsNullOrEmpty(Convert.ToString(insertion.Cells[field].Value)));
            insertionBegun = false;
            typedFields.Clear();
            if (add)
            {
                DataRow row = CreateDataRow();
                foreach (Cell cell in insertion.Cells)
                    row.Cells[cell.FieldName].SetValueQuietly(cell.Value);
                if (AddingDataRow != null)
                    AddingDataRow(this, new AddingDataRowEventArgs(row));
                foreach (Cell cell in insertion.Cells)
                    cell.SetValueQuietly(null);
                dataRows.Add(row);
            }
            else
            {
                foreach (Cell cell in insertion.Cells)
                    cell.SetValueQuietly(null);
            }
            if (dataRows.Count < view.Rows.Count)
                Quietly(delegate { FillViewRow(insertion, dataRows.Count); });
        }

        private void OnViewCellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            InsertionRow insertion = Insertion;
            if (insertion != null && e.RowIndex == dataRows.Count && !insertionBegun)
            {
                insertionBegun = true;
                insertion.RaiseEditBegun();
            }
        }

        // ---- view to model ----

        private void OnViewCellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (syncing > 0 || e.RowIndex < 0 || e.ColumnIndex < 0)
                return;
            Column column = (Column)view.Columns[e.ColumnIndex].Tag;
            object value = view.Rows[e.RowIndex].Cells[e.ColumnIndex].Value;
            if (value is DBNull)
                value = column.DataType == typeof(string) ? string.Empty : null;
            int number;
            if (value is string && column.DataType == typeof(int) && int.TryParse((string)value, out number))
                value = number;
            Row row = RowAt(e.RowIndex);
            DataRow dataRow = row as DataRow;
            InsertionRow insertion = row as InsertionRow;
            if (dataRow != null)
            {
                dataRow.Cells[column.FieldName].Value = value;
            }
            else if (insertion != null)
            {
                InsertionCell cell = (InsertionCell)insertion.Cells[column.FieldName];
                if (Equals(cell.Value ?? string.Empty, value ?? string.Empty))
                    return;
                ValueChangingEventArgs args = new ValueChangingEventArgs(value);
                cell.RaiseValueChanging(args);
                cell.Value = args.NewValue;
                ShowCellValue(insertion, cell);
                typedFields.Add(column.FieldName);
            }
        }

        private void OnViewDirtyStateChanged(object sender, EventArgs e)
        {
            if (view.CurrentCell is DataGridViewCheckBoxCell && view.IsCurrentCellDirty)
                view.CommitEdit(DataGridViewDataErrorContexts.Commit);
        }

        private void OnViewCurrentCellChanged(object sender, EventArgs e)
        {
            int current = view.CurrentCell == null ? -1 : view.CurrentCell.RowIndex;
            int previous = lastViewRow;
            lastViewRow = current;
            if (syncing == 0 && previous == dataRows.Count && current != previous)
                BeginInvokeIfCreated(CommitInsertionRow);
        }

        private void BeginInvokeIfCreated(MethodInvoker action)
        {
            if (IsHandleCreated)
                BeginInvoke(action);
            else
                action();
        }

        private void OnViewSelectionChanged(object sender, EventArgs e)
        {
            if (syncing > 0)
                return;
            selectedRows.Clear();
            IEnumerable<int> indexes = view.SelectedCells.Cast<DataGridViewCell>().Select(c => c.RowIndex)
                .Concat(view.SelectedRows.Cast<DataGridViewRow>().Select(r => r.Index));
            foreach (int index in indexes.Distinct().OrderBy(i => i))
            {
                if (index >= 0 && index < dataRows.Count)
                    selectedRows.Add(dataRows[index]);
            }
        }

        private void OnViewCellMouseEnter(object sender, DataGridViewCellEventArgs e)
        {
            CellRow row = RowAt(e.RowIndex) as CellRow;
            if (row == null || e.ColumnIndex < 0)
                return;
            row.Cells[view.Columns[e.ColumnIndex].Name].RaiseMouseEnter();
            // A tooltip set on this control follows the pointer over the hosted view from cell to cell.
            OnMouseLeave(EventArgs.Empty);
            OnMouseEnter(EventArgs.Empty);
        }

        private void OnViewColumnWidthChanged(object sender, DataGridViewColumnEventArgs e)
        {
            if (syncing == 0)
                ((Column)e.Column.Tag).SetWidthFromView(e.Column.Width);
        }

        private void OnViewEditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            e.Control.KeyPress -= OnNumericKeyPress;
            Column column = (Column)view.Columns[view.CurrentCell.ColumnIndex].Tag;
            if (column.CellEditorManager is NumericEditor)
                e.Control.KeyPress += OnNumericKeyPress;
            ComboBox comboBox = e.Control as ComboBox;
            if (comboBox == null)
                return;
            comboBox.SelectionChangeCommitted -= OnComboBoxPicked;
            comboBox.SelectionChangeCommitted += OnComboBoxPicked;
            comboBox.KeyDown -= OnComboBoxKeyDown;
            comboBox.KeyDown += OnComboBoxKeyDown;
        }

        /// <summary>Mono's drop-down list keeps Enter to itself: Enter adds a picked value as it adds a typed one.</summary>
        private void OnComboBoxKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyData == Keys.Enter)
                e.Handled = view.AddInsertionRow();
        }

        /// <summary>A value picked from a drop-down list is taken at once.</summary>
        private void OnComboBoxPicked(object sender, EventArgs e)
        {
            view.NotifyCurrentCellDirty(true);
            view.CommitEdit(DataGridViewDataErrorContexts.Commit);
        }

        /// <summary>
        /// Only keystrokes are filtered. Text pasted with Ctrl+V reaches the cell unchecked. In an
        /// int column, text that does not parse stays a string (see OnViewCellValueChanged),
        /// whereas Xceed's numeric editor keeps non-numeric text out.
        /// </summary>
        private static void OnNumericKeyPress(object sender, KeyPressEventArgs e)
        {
            if (!char.IsDigit(e.KeyChar) && !char.IsControl(e.KeyChar))
                e.Handled = true;
        }
    }
}

namespace Xceed.Utils
{
    /// <summary>The DataGridView that shows a GridControl's rows; its keys go to the grid control.</summary>
    internal class GridView : DataGridView
    {
        private readonly Xceed.Grid.GridControl grid;

        public GridView(Xceed.Grid.GridControl grid)
        {
            this.grid = grid;
        }

        /// <summary>
        /// A click on a row selector makes its row the current row, selected, with no cell being edited,
        /// as it does in the grid (Mono's view leaves the current cell where it was).
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            HitTestInfo hit = HitTest(e.X, e.Y);
            DataGridViewCell first = hit.Type != DataGridViewHitTestType.RowHeader ? null
                : Rows[hit.RowIndex].Cells.Cast<DataGridViewCell>().FirstOrDefault(c => c.Visible);
            if (first == null)
                return;
            DataGridViewEditMode editMode = EditMode;
            EditMode = DataGridViewEditMode.EditProgrammatically;
            try
            {
                EndEdit();
                CurrentCell = first;
            }
            finally
            {
                EditMode = editMode;
            }
            ClearSelection();
            Rows[hit.RowIndex].Selected = true;
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            grid.RaiseKeyDown(e);
            if (!e.Handled && e.KeyData == Keys.Enter)
                e.Handled = AddInsertionRow();
            if (!e.Handled)
                base.OnKeyDown(e);
        }

        protected override bool ProcessDialogKey(Keys keyData)
        {
            if (keyData == Keys.Enter && AddInsertionRow())
                return true;
            return base.ProcessDialogKey(keyData);
        }

        /// <summary>Adds the row typed or picked into the insertion row, when the current cell lies in that row.</summary>
        internal bool AddInsertionRow()
        {
            if (CurrentCell == null || CurrentCell.RowIndex != RowCount - 1)
                return false;
            EndEdit();
            grid.CommitInsertionRow();
            return true;
        }
    }
}
