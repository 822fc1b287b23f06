// Stand-in for the Xceed Grid library: rows, cells and their events, written from the callers in this
// project. A data row made from the grid's row template raises the template's CellValueChanged handlers,
// and its cells raise the MouseEnter handlers of the template's cells, with the data row or cell as sender.
using System;
using System.ComponentModel;
using System.Drawing;
using Xceed.Grid.Collections;

namespace Xceed.Grid
{
    public delegate void ValueChangingEventHandler(object sender, ValueChangingEventArgs e);
    public delegate void AddingDataRowEventHandler(object sender, AddingDataRowEventArgs e);

    public class ValueChangingEventArgs : EventArgs
    {
        internal ValueChangingEventArgs(object newValue)
        {
            NewValue = newValue;
        }

        /// <summary>The value about to be taken; a handler may change or clear it.</summary>
        public object NewValue { get; set; }
    }

    public class AddingDataRowEventArgs : EventArgs
    {
        internal AddingDataRowEventArgs(DataRow dataRow)
        {
            DataRow = dataRow;
        }

        public DataRow DataRow { get; private set; }
    }

    public abstract class Row : GridElement
    {
        internal GridControl Grid;

        public int Height { get; set; }

        public virtual void Remove()
        {
        }
    }

    /// <summary>
    /// A row with one cell per column of its grid: the cells that the designer does not add are made
    /// when the cells are read after the grid's initialization.
    /// </summary>
    public abstract class CellRow : Row, ISupportInitialize
    {
        private readonly CellList cells;

        protected CellRow()
        {
            cells = new CellList(this);
        }

        public CellList Cells
        {
            get
            {
                if (Grid != null && !Grid.Initializing)
                {
                    foreach (Column column in Grid.Columns)
                    {
                        if (column.FieldName != null && cells.Find(column.FieldName) == null)
                        {
                            Cell cell = CreateCell();
                            cell.Initialize(column.FieldName);
                            cells.Add(cell);
                        }
                    }
                }
                return cells;
            }
        }

        public virtual string AccessibleName { get { return string.Empty; } }

        internal abstract Cell CreateCell();

        internal virtual void OnCellValueChanged(Cell cell)
        {
            if (Grid != null)
                Grid.ShowCellValue(this, cell);
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }

    public class DataRow : CellRow
    {
        internal DataRow Template;

        public event EventHandler CellValueChanged;

        /// <summary>"Data Row N", N counting the grid's data rows from 1; 0 for a row outside them.</summary>
        public override string AccessibleName
        {
            get { return "Data Row " + (Grid == null ? 0 : Grid.DataRows.IndexOf(this) + 1); }
        }

        public void EndEdit()
        {
            if (Grid != null)
                Grid.ShowRow(this);
        }

        public override void Remove()
        {
            if (Grid != null)
                Grid.DataRows.Remove(this);
        }

        internal override Cell CreateCell()
        {
            return new DataCell();
        }

        internal override void OnCellValueChanged(Cell cell)
        {
            base.OnCellValueChanged(cell);
            EventHandler handler = (Template ?? this).CellValueChanged;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }
    }

    /// <summary>The row where a new data row is typed.</summary>
    public class InsertionRow : CellRow
    {
        public event EventHandler EditBegun;

        internal override Cell CreateCell()
        {
            return new InsertionCell();
        }

        internal void RaiseEditBegun()
        {
            if (EditBegun != null)
                EditBegun(this, EventArgs.Empty);
        }
    }

    public class ColumnManagerRow : CellRow
    {
        public bool AllowColumnResize { get; set; }

        internal override Cell CreateCell()
        {
            return new ColumnManagerCell();
        }
    }

    public abstract class Cell : VisualGridElement
    {
        private object value;

        /// <summary>The template row's cell whose MouseEnter handlers this cell raises.</summary>
        internal Cell TemplateCell;

        public CellRow ParentRow { get; internal set; }
        public string FieldName { get; private set; }

        public event EventHandler MouseEnter;

        public void Initialize(string fieldName)
        {
            FieldName = fieldName;
        }

        public object Value
        {
            get { return value; }
            set
            {
                if (Equals(this.value, value))
                    return;
                this.value = value;
                if (ParentRow != null)
                    ParentRow.OnCellValueChanged(this);
            }
        }

        internal void SetValueQuietly(object newValue)
        {
            value = newValue;
        }

        internal void RaiseMouseEnter()
        {
            EventHandler handler = (TemplateCell ?? this).MouseEnter;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }
    }

    public class DataCell : Cell
    {
    }

    public class ColumnManagerCell : Cell
    {
        public ContentAlignment BackgroundImageAlignment { get; set; }
    }

    public class InsertionCell : Cell
    {
        public object IdleValue { get; set; }

        public event ValueChangingEventHandler ValueChanging;

        internal void RaiseValueChanging(ValueChangingEventArgs e)
        {
            if (ValueChanging != null)
                ValueChanging(this, e);
        }
    }
}
