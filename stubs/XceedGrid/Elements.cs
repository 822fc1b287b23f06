// Stand-in for the Xceed Grid library: grid elements, columns and styles, written from the callers in
// this project. Appearance values that the designer sets are stored; those the grid can show are applied
// to the DataGridView that GridControl hosts.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Xceed.Grid.Editors;
using Xceed.Grid.Viewers;

namespace Xceed.Grid
{
    public enum GridScrollBars { Both, ForcedVertical }
    public enum SortDirection { None, Ascending, Descending }
    public enum VerticalAlignment { Top, Center, Bottom }

    /// <summary>Holds the licence key that the program sets; nothing checks it.</summary>
    public static class Licenser
    {
        public static string LicenseKey { get; set; }
    }

    public class GridElement
    {
        private bool visible = true;

        /// <summary>Called when a value that the grid shows changes.</summary>
        internal Action Changed;

        public virtual bool Visible
        {
            get { return visible; }
            set { visible = value; if (Changed != null) Changed(); }
        }

        public bool ClipPartialLine { get; set; }
    }

    public class GridElementStyle
    {
        public Color BackColor { get; set; }
        public Color ForeColor { get; set; }
        public Font Font { get; set; }
        public bool OverrideUIStyle { get; set; }
        public VerticalAlignment VerticalAlignment { get; set; }
    }

    public class VisualGridElementStyle : GridElementStyle
    {
    }

    public class VisualGridElement : GridElement
    {
        private readonly VisualGridElementStyle hotVisualStyle = new VisualGridElementStyle();

        /// <summary>
        /// The hot style is only stored and nothing applies it, so a row under the pointer keeps
        /// its normal colours, unlike Xceed's grid, where this style shows on hover.
        /// </summary>
        public VisualGridElementStyle HotVisualStyle { get { return hotVisualStyle; } }
    }

    public class ReportStyle
    {
        public bool ClipPartialLine { get; set; }
    }

    /// <summary>A column: its field name and type come from Initialize; the grid shows it as a DataGridView column.</summary>
    public class Column : GridElement
    {
        private string title;
        private int width = 100;
        private int visibleIndex;
        private string nullText;
        private CellEditorManager cellEditorManager;
        private CellViewerManager cellViewerManager;
        private readonly ReportStyle reportStyle = new ReportStyle();

        public string FieldName { get; private set; }
        public Type DataType { get; private set; }

        public void Initialize(string fieldName, Type dataType)
        {
            FieldName = fieldName;
            DataType = dataType;
            OnChanged();
        }

        public string Title { get { return title; } set { title = value; OnChanged(); } }
        public int Width { get { return width; } set { width = value; OnChanged(); } }
        public int VisibleIndex { get { return visibleIndex; } set { visibleIndex = value; OnChanged(); } }
        public string NullText { get { return nullText; } set { nullText = value; OnChanged(); } }
        public CellEditorManager CellEditorManager { get { return cellEditorManager; } set { cellEditorManager = value; OnChanged(); } }
        public CellViewerManager CellViewerManager { get { return cellViewerManager; } set { cellViewerManager = value; OnChanged(); } }
        public ReportStyle ReportStyle { get { return reportStyle; } }
        /// <summary>
        /// Fixed, CanBeSorted, MaxWidth, MinWidth, FormatSpecifier and SortDirection are only
        /// stored. Setting them calls no Changed, and the shown grid never reads them, so the
        /// column is not frozen, bounded, formatted or sorted, as it would be in Xceed's grid.
        /// </summary>
        public bool Fixed { get; set; }
        public bool CanBeSorted { get; set; }
        public int MaxWidth { get; set; }
        public int MinWidth { get; set; }
        public string FormatSpecifier { get; set; }
        public SortDirection SortDirection { get; set; }

        public event EventHandler WidthChanged;

        internal void SetWidthFromView(int newWidth)
        {
            width = newWidth;
            if (WidthChanged != null)
                WidthChanged(this, EventArgs.Empty);
        }

        private void OnChanged()
        {
            if (Changed != null)
                Changed();
        }
    }

    public class GridStyle : VisualGridElementStyle
    {
        public BorderStyle BorderStyle { get; set; }
        public Color SelectionBackColor { get; set; }
        public Color SelectionForeColor { get; set; }
        public Color InactiveSelectionBackColor { get; set; }
        public Color InactiveSelectionForeColor { get; set; }
        public Color GridLineColor { get; set; }
    }

    public class GroupByRowStyle : VisualGridElementStyle
    {
        public Color CellBackColor { get; set; }
        public Color CellForeColor { get; set; }
        public Font CellFont { get; set; }
    }

    /// <summary>Colours and fonts for the parts of a grid, applied by ApplyStyleSheet.</summary>
    public class StyleSheet
    {
        private readonly GridStyle grid = new GridStyle();
        private readonly VisualGridElementStyle fixedFooter = new VisualGridElementStyle();
        private readonly VisualGridElementStyle fixedHeader = new VisualGridElementStyle();
        private readonly VisualGridElementStyle gridFooter = new VisualGridElementStyle();
        private readonly VisualGridElementStyle gridHeader = new VisualGridElementStyle();
        private readonly VisualGridElementStyle columnManagerRow = new VisualGridElementStyle();
        private readonly VisualGridElementStyle rowSelectorPane = new VisualGridElementStyle();
        private readonly GroupByRowStyle groupByRow = new GroupByRowStyle();
        private readonly VisualGridElementStyle groupMargin = new VisualGridElementStyle();
        private readonly VisualGridElementStyle groupManagerRow = new VisualGridElementStyle();
        private readonly List<VisualGridElementStyle> dataRows = new List<VisualGridElementStyle>();

        public GridStyle Grid { get { return grid; } }
        public VisualGridElementStyle FixedFooter { get { return fixedFooter; } }
        public VisualGridElementStyle FixedHeader { get { return fixedHeader; } }
        public VisualGridElementStyle GridFooter { get { return gridFooter; } }
        public VisualGridElementStyle GridHeader { get { return gridHeader; } }
        public VisualGridElementStyle ColumnManagerRow { get { return columnManagerRow; } }
        public VisualGridElementStyle RowSelectorPane { get { return rowSelectorPane; } }
        public GroupByRowStyle GroupByRow { get { return groupByRow; } }
        public VisualGridElementStyle GroupMargin { get { return groupMargin; } }
        public VisualGridElementStyle GroupManagerRow { get { return groupManagerRow; } }
        public List<VisualGridElementStyle> DataRows { get { return dataRows; } }
    }

    /// <summary>A detail grid; it keeps the style sheet applied to it.</summary>
    public class DetailGrid
    {
        internal StyleSheet StyleSheet { get; private set; }

        /// <summary>
        /// Only keeps the sheet, and no colour or font changes anywhere, whereas Xceed's detail
        /// grid takes the sheet's styles onto its rows.
        /// </summary>
        public void ApplyStyleSheet(StyleSheet styleSheet)
        {
            StyleSheet = styleSheet;
        }
    }
}
