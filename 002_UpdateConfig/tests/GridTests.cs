/*
 * Exercises the processes grid and the update-time grid. It covers rows typed into the insertion
 * row, per-column rules that refuse values and raise balloons, and removing rows by key and by
 * button. It also checks column tooltips, columns shown and hidden by check boxes, and the
 * 48-entry time list. Balloons collects the text of open PopupWindow forms, so a refused value is
 * confirmed both by the cell staying null and by its message appearing. Tests check the relevant
 * boxes before touching CPU or Idle Time Timeout, which start hidden.
 */
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xceed.Grid;
using Xunit;
using static UpdateConfig.Tests.Configurator;

namespace UpdateConfig.Tests
{
    /// <summary>The processes grid, its columns and the update times.</summary>
    [Collection(StandIns.Name)]
    public class GridTests
    {
        private static List<string> Balloons()
        {
            // Matches the popup type by name and reads its first child's text. Balloons from
            // earlier steps of the same test are still open, so callers check with Contains.
            return Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "PopupWindow")
                .Select(f => f.Controls[0].Text).ToList();
        }

        [Fact]
        public void A_process_typed_into_the_insertion_row_joins_the_grid_with_title_and_project_off()
        {
            Ui.Run(TypedProcessJoins);
        }

        private static void TypedProcessJoins()
        {
            Fresh();
            GridControl grid = Get<GridControl>(Open(), "gridSetProcesses");
            // On an empty grid, row 0 is the insertion row. The typed values only become a data
            // row when Return commits them.
            Type(grid, 0, "Process Name", "notepad");
            Type(grid, 0, "Process Description", "Editor");
            Press("Return");
            Assert.Equal(1, grid.DataRows.Count);
            DataRow row = grid.DataRows[0];
            Assert.Equal("notepad", row.Cells["Process Name"].Value);
            Assert.Equal("Editor", row.Cells["Process Description"].Value);
            // For a typed row, the two check columns start as false rather than null.
            Assert.Equal(false, row.Cells["Use Title"].Value);
            Assert.Equal(false, row.Cells["Project"].Value);
            // Accessible names count from one, so the first data row is Data Row 1.
            Assert.Equal("Data Row 1", row.AccessibleName);
        }

        [Fact]
        public void Forbidden_or_emptied_names_in_the_insertion_row_get_a_balloon_and_no_row()
        {
            Ui.Run(ForbiddenNames);
        }

        private static void ForbiddenNames()
        {
            Fresh();
            GridControl grid = Get<GridControl>(Open(), "gridSetProcesses");
            // The asterisk is one of the characters listed in the balloon, so the value never
            // reaches the cell and row 0, column 0 stays null.
            Type(grid, 0, "Process Name", "a*b");
            Assert.Contains("name cannot contain any of the follwing charaectors  ? , > , < , | , ' , * ", Balloons());
            Assert.Null(View(grid)[0, 0].Value);
            Type(grid, 0, "Windows Title", "Report");
            // Emptying a title that held a value raises the empty-cell balloon. With no valid name
            // entered, the Return below adds no row.
            Type(grid, 0, "Windows Title", "");
            Assert.Contains("The cell should not be empty. Please enter a value", Balloons());
            Press("Return");
            Assert.Equal(0, grid.DataRows.Count);
        }

        [Fact]
        public void Data_row_values_are_checked_against_the_rules_of_their_column()
        {
            Ui.Run(DataRowRules);
        }

        private static void DataRowRules()
        {
            Fresh();
            UpdateAppConfig form = Open();
            Get<CheckBox>(form, "chkCPU").Checked = true;
            Get<CheckBox>(form, "chkUsageTimeOnly").Checked = true;
            GridControl grid = Get<GridControl>(form, "gridSetProcesses");
            DataRow row = grid.DataRows.AddNew();
            // Assigning the value directly, rather than typing it, still runs the column rules:
            // the pipe is refused and the cell stays null.
            row.Cells["Process Name"].Value = "calc|x";
            Assert.Null(row.Cells["Process Name"].Value);
            // A question mark is refused in the title just as forbidden characters are in the
            // name.
            row.Cells["Windows Title"].Value = "Is it?";
            Assert.Null(row.Cells["Windows Title"].Value);
            row.Cells["Idle Time Timeout"].Value = "ten";
            Assert.Null(row.Cells["Idle Time Timeout"].Value);
            Assert.Contains("The cell should be in minutes integer. Please enter a valid number", Balloons());
            // Leading zeros are dropped but the value stays text, so 045 is stored as the string
            // 45.
            row.Cells["Idle Time Timeout"].Value = "045";
            Assert.Equal("45", row.Cells["Idle Time Timeout"].Value);
            // 150 is over the 100 limit and is refused. The typed 35 below is kept as the integer
            // 35.
            row.Cells["CPU"].Value = 150;
            Assert.Null(row.Cells["CPU"].Value);
            Assert.Contains("The CPU percentage value should be less than 100.Please enter a valid CPU percentage.", Balloons());
            Type(grid, 0, "CPU", "35");
            Assert.Equal(35, row.Cells["CPU"].Value);
        }

        [Fact]
        public void Delete_key_delete_selected_record_and_clear_all_remove_rows()
        {
            Ui.Run(RemoveRows);
        }

        private static void RemoveRows()
        {
            Fresh();
            UpdateAppConfig form = Open();
            GridControl grid = Get<GridControl>(form, "gridSetProcesses");
            foreach (string name in new[] { "a", "b", "c", "d" })
            {
                DataRow row = grid.DataRows.AddNew();
                row.Cells["Process Name"].Value = name;
                // EndEdit commits each new row, so all four names are data rows before any is
                // removed.
                row.EndEdit();
            }
            // Selects row 1, which holds b, before Delete.
            ClickCell(grid, 1, -1);
            Press("Delete");
            Assert.Equal(new object[] { "a", "c", "d" }, grid.DataRows.Select(r => r.Cells[0].Value));
            // After the first removal, index 2 holds d, so the button removes d and leaves a and
            // c.
            ClickCell(grid, 2, -1);
            Click(form, "btnDeleteSelectedRecord");
            Assert.Equal(new object[] { "a", "c" }, grid.DataRows.Select(r => r.Cells[0].Value));
            Click(form, "btnClearGrid");
            Assert.Equal(0, grid.DataRows.Count);
        }

        [Fact]
        public void Entering_a_cell_sets_the_tooltip_of_its_column()
        {
            Ui.Run(Tooltips);
        }

        private static void Tooltips()
        {
            Fresh();
            UpdateAppConfig form = Open();
            GridControl grid = Get<GridControl>(form, "gridSetProcesses");
            grid.DataRows.AddNew().EndEdit();
            // toolTip1 is a private field of the form, so it is read by reflection to see the text
            // it holds for the grid.
            ToolTip tip = (ToolTip)typeof(UpdateAppConfig).GetField("toolTip1", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
            DataGridView view = View(grid);
            PointAt(grid, 0, view.Columns["Windows Title"].Index);
            Assert.Equal("Add part of the title that needs to be in the Windows Title", tip.GetToolTip(grid));
            // Moving to another column replaces the grid's single tooltip text, so this check sees
            // Process Name's text.
            PointAt(grid, 0, view.Columns["Process Name"].Index);
            Assert.StartsWith("Process Name as it appears", tip.GetToolTip(grid));
        }

        [Fact]
        public void Usage_time_only_and_cpu_boxes_show_and_hide_their_columns()
        {
            Ui.Run(ColumnsFollowBoxes);
        }

        private static void ColumnsFollowBoxes()
        {
            Fresh();
            UpdateAppConfig form = Open();
            DataGridView view = View(Get<GridControl>(form, "gridSetProcesses"));
            Assert.False(view.Columns["CPU"].Visible);
            Assert.False(view.Columns["Idle Time Timeout"].Visible);
            // Each box shows only its own column: CPU appears while Idle Time Timeout stays
            // hidden.
            Get<CheckBox>(form, "chkCPU").Checked = true;
            Assert.True(view.Columns["CPU"].Visible);
            Assert.False(view.Columns["Idle Time Timeout"].Visible);
            // Usage-time is turned on before CPU is turned off, and each column then follows only
            // its own box.
            Get<CheckBox>(form, "chkUsageTimeOnly").Checked = true;
            Get<CheckBox>(form, "chkCPU").Checked = false;
            Assert.False(view.Columns["CPU"].Visible);
            Assert.True(view.Columns["Idle Time Timeout"].Visible);
        }

        [Fact]
        public void Update_times_are_picked_from_the_half_hour_list()
        {
            Ui.Run(PickTime);
        }

        private static void PickTime()
        {
            Fresh();
            UpdateAppConfig form = Open();
            // This box is checked before the update-time grid is used.
            Get<CheckBox>(form, "ckBClientUpdationOption").Checked = true;
            GridControl grid = Get<GridControl>(form, "gridUpdationTime");
            DataGridViewComboBoxColumn column = (DataGridViewComboBoxColumn)View(grid).Columns[0];
            System.Data.DataTable times = (System.Data.DataTable)column.DataSource;
            // The 48 entries are the half hours from 00:00 to 23:30.
            Assert.Equal(48, times.Rows.Count);
            Assert.Equal("00:00", times.Rows[0][0]);
            Assert.Equal("23:30", times.Rows[47][0]);
            ClickCell(grid, 0, 0);
            // Three Down presses from 00:00 pass 00:30 and 01:00 and land on 01:30, which Return
            // commits.
            Press("Down Down Down Return");
            Assert.Equal("01:30", grid.DataRows[0].Cells[0].Value);
        }
    }
}
