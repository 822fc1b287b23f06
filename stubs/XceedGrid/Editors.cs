// Stand-in for the Xceed Grid and Editors libraries: cell editors and viewers and the editor controls,
// written from the callers in this project. The grid edits a column through the DataGridView column
// that its editor asks for: a check box, a numbers-only text box or a drop-down list.
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Xceed.Editors;
using Xceed.Grid;

namespace Xceed.Grid.Editors
{
    public class CellEditorManager
    {
    }

    public class CheckBoxEditor : CellEditorManager
    {
        private readonly WinCheckBox templateControl = new WinCheckBox();

        public WinCheckBox TemplateControl { get { return templateControl; } }
    }

    /// <summary>Lets only digits be typed.</summary>
    public class NumericEditor : CellEditorManager
    {
        private readonly WinNumericTextBox templateControl = new WinNumericTextBox();

        public WinNumericTextBox TemplateControl { get { return templateControl; } }
    }

    /// <summary>A drop-down list of the rows of a table; the cell takes the ValueMember column of the row picked.</summary>
    public class ComboBoxEditor : CellEditorManager
    {
        private readonly WinComboBox templateControl = new WinComboBox();

        public ComboBoxEditor(DataTable dataSource, string dataMember, string displayMember)
        {
            DataSource = dataSource;
            DisplayMember = displayMember;
        }

        internal DataTable DataSource { get; private set; }
        internal string DisplayMember { get; private set; }

        public string ValueMember { get; set; }

        public WinComboBox TemplateControl { get { return templateControl; } }
    }
}

namespace Xceed.Grid.Viewers
{
    public class CellViewerManager
    {
    }

    /// <summary>Shows a cell's value as its text in the table's DisplayMember column.</summary>
    public class ComboBoxViewer : CellViewerManager
    {
        public ComboBoxViewer(DataTable dataSource, string dataMember, string displayMember)
        {
        }
    }
}

namespace Xceed.Editors
{
    public enum EnhancedBorderStyle { None }

    public class Margins
    {
        private readonly int left, right, top, bottom;

        public Margins(int left, int right, int top, int bottom)
        {
            this.left = left;
            this.right = right;
            this.top = top;
            this.bottom = bottom;
        }
    }

    public class WinPanel : Panel
    {
    }

    public class WinCheckBox : CheckBox
    {
    }

    public class WinNumericTextBox : Control, ISupportInitialize
    {
        private readonly Control textBoxArea = new TextBox { Dock = DockStyle.Fill };
        private readonly Control dropDownControl = new Control();

        public bool AllowDropDown { get; set; }
        public EnhancedBorderStyle BorderStyle { get; set; }
        public Control TextBoxArea { get { return textBoxArea; } }
        public Control DropDownButton { get; set; }
        public Control DropDownControl { get { return dropDownControl; } }
        public Margins TextPadding { get; set; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }

    public class WinComboBox : Control
    {
        private readonly GridControl dropDownControl = new GridControl();

        public GridControl DropDownControl { get { return dropDownControl; } }
        public Size DropDownSize { get; set; }
    }
}
