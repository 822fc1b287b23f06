// Stand-in for the Xceed Grid library: the grid's collections, written from the callers in this project.
using System;
using System.Collections;
using System.Collections.Generic;
using Xceed.Utils.Collections;

namespace Xceed.Grid.Collections
{
    /// <summary>
    /// The grid's collections keep their elements in the plain list of ElementList and report each
    /// change back to the grid they were made for. The grid then updates its columns, data rows and
    /// cells. A column added to a list that has a grid also gets a Changed handler that reports to
    /// that grid.
    /// </summary>
    public class ColumnList : ElementList<Column>
    {
        private readonly GridControl grid;

        internal ColumnList(GridControl grid)
        {
            this.grid = grid;
        }

        public Column this[int index] { get { return Items[index]; } }

        public void Add(Column column)
        {
            Items.Add(column);
            if (grid != null)
            {
                column.Changed = delegate { grid.ColumnChanged(column); };
                grid.ColumnsChanged();
            }
        }

        public void AddRange(Column[] columns)
        {
            foreach (Column column in columns)
                Add(column);
        }
    }

    public class RowList : ElementList<Row>
    {
        private readonly GridControl grid;

        internal RowList(GridControl grid)
        {
            this.grid = grid;
        }

        public void Add(Row row)
        {
            row.Grid = grid;
            Items.Add(row);
            grid.ColumnsChanged();
        }
    }

    public class DataRowList : ElementList<DataRow>
    {
        private readonly GridControl grid;

        internal DataRowList(GridControl grid)
        {
            this.grid = grid;
        }

        public DataRow this[int index] { get { return Items[index]; } }

        internal int IndexOf(DataRow row)
        {
            return Items.IndexOf(row);
        }

        /// <summary>Adds a new data row made from the row template and returns it.</summary>
        public DataRow AddNew()
        {
            DataRow row = grid.CreateDataRow();
            Add(row);
            return row;
        }

        internal void Add(DataRow row)
        {
            Items.Add(row);
            grid.DataRowAdded(row);
        }

        internal void Remove(DataRow row)
        {
            int index = Items.IndexOf(row);
            if (index < 0)
                return;
            Items.RemoveAt(index);
            grid.DataRowRemoved(row, index);
        }

        public void Clear()
        {
            Items.Clear();
            grid.DataRowsCleared();
        }
    }

    public class CellList : ElementList<Cell>
    {
        private readonly CellRow row;

        internal CellList(CellRow row)
        {
            this.row = row;
        }

        public Cell this[int index] { get { return Items[index]; } }

        public Cell this[string fieldName]
        {
            get
            {
                Cell cell = Find(fieldName);
                if (cell == null)
                    throw new ArgumentException("The row has no cell for the field '" + fieldName + "'.");
                return cell;
            }
        }

        internal Cell Find(string fieldName)
        {
            return Items.Find(cell => cell.FieldName == fieldName);
        }

        public void Add(Cell cell)
        {
            cell.ParentRow = row;
            Items.Add(cell);
        }
    }
}

namespace Xceed.Utils.Collections
{
    /// <summary>The list under the grid's collections.</summary>
    public abstract class ElementList<T> : IEnumerable<T>
    {
        internal readonly List<T> Items = new List<T>();

        public int Count { get { return Items.Count; } }

        public IEnumerator<T> GetEnumerator()
        {
            return Items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
