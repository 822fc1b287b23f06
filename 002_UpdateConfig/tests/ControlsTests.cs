/*
 * Builds the configurator's container controls, group box and start-up form on the thread that
 * Ui.Run supplies, then checks their styling and padding. It also renders each control to a bitmap
 * and looks for the colours of its borders and caption. Draw turns a control into pixels and
 * HasColor searches them, so each control is given a size before it is drawn.
 */
using System.Drawing;
using System.Windows.Forms;
using Xceed.Grid;
using Xunit;

namespace UpdateConfig.Tests
{
    /// <summary>The program's own controls build and draw.</summary>
    [Collection(StandIns.Name)]
    public class ControlsTests
    {
        private static Bitmap Draw(Control control)
        {
            // The bitmap takes the control's own size, so a control of zero width or height would
            // make the Bitmap constructor throw.
            Bitmap bitmap = new Bitmap(control.Width, control.Height);
            control.DrawToBitmap(bitmap, new Rectangle(Point.Empty, control.Size));
            return bitmap;
        }

        private static bool HasColor(Bitmap bitmap, Color color)
        {
            // Scans every pixel and stops at the first exact ARGB match. ToArgb is used on both
            // sides because a named colour and the same colour built with FromArgb are not equal
            // under Color's own equality.
            for (int x = 0; x < bitmap.Width; x++)
                for (int y = 0; y < bitmap.Height; y++)
                    if (bitmap.GetPixel(x, y).ToArgb() == color.ToArgb())
                        return true;
            return false;
        }

        [Fact]
        public void Own_containers_style_their_grid_and_draw_their_borders()
        {
            Ui.Run(Containers);
        }

        private static void Containers()
        {
            GridControl grid = new GridControl { Dock = DockStyle.Fill };
            XceedGridContainer gridContainer = new XceedGridContainer { Size = new Size(200, 100), BackColor = Color.White };
            gridContainer.Controls.Add(grid);
            XceedGridContainer.SetGridStyle(grid);
            // SetGridStyle is called only after the grid has joined its container, and the grid's
            // first child is read here as a DataGridView.
            Assert.Equal(Color.LightGray, ((DataGridView)grid.Controls[0]).GridColor);
            Assert.NotNull(grid.Region);
            Assert.True(HasColor(Draw(gridContainer), Color.FromArgb(188, 188, 198)));

            XceedOptionsContainer options = new XceedOptionsContainer { Size = new Size(100, 50), BackColor = Color.Red };
            Assert.Equal(8, options.DockPadding.Bottom);
            // The centre pixel of the 100 by 50 box lies well inside the padding and borders, so
            // it should keep the back colour.
            Assert.Equal(Color.Red.ToArgb(), Draw(options).GetPixel(50, 25).ToArgb());

            XceedGroupBox groupBox = new XceedGroupBox { Size = new Size(200, 100), Text = "Caption", BackColor = Color.White };
            Bitmap box = Draw(groupBox);
            Assert.True(HasColor(box, Color.FromArgb(188, 188, 198)));
            Assert.True(HasColor(box, Color.FromArgb(216, 84, 2)));

            // The panel passed in becomes the form's first control, filling a client area of 816
            // by 590.
            Form form = XceedUnifiedLook.GetStartUpForm(new Panel(), "Unified");
            Assert.Equal("Unified", form.Text);
            Assert.Equal(new Size(816, 590), form.ClientSize);
            Assert.Equal(DockStyle.Fill, form.Controls[0].Dock);
        }
    }
}
