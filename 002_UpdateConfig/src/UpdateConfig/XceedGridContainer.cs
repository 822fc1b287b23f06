/*
 * Supplies one shared Xceed grid style sheet, built once in the static constructor, plus static
 * helpers that apply it to a grid, a detail grid or a combo box's drop-down grid. As a panel it
 * paints its own background and a rounded gray outline inside a 2-pixel dock padding. It also
 * clips the corners of a fill-docked grid so the grid's square corners do not cover that outline.
 * The clipping is applied when a grid is added and again on every resize, after layout has given
 * the grid its new size.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.ComponentModel;
using System.Windows.Forms.Design;

using Xceed.Grid;
using Xceed.Editors;

namespace UpdateConfig
{
    /// <summary>
    /// Panel that draws a rounded border around a docked grid. It uses a static style sheet
    /// which is public and can be used ouside of the XceedGridContainer.
    /// </summary>
    public class XceedGridContainer : WinPanel
    {
        /// <summary>
        /// Runs once before the type is first used, so every caller of GridStyleSheet and the
        /// SetGridStyle helpers sees the same fully built sheet; the readonly static field can only
        /// be assigned here.
        /// </summary>
        static XceedGridContainer()
        {
            StyleSheet gridStyleSheet = new StyleSheet();
            // The sheet removes the grid's own border because the container draws the rounded
            // outline instead; this is also why SetWinComboBoxStyle saves and restores the border
            // style.
            gridStyleSheet.Grid.BorderStyle = BorderStyle.None;
            gridStyleSheet.Grid.BackColor = Color.White;
            gridStyleSheet.Grid.ForeColor = Color.Black;
            gridStyleSheet.Grid.Font = new Font("Verdana", 8.25f);
            gridStyleSheet.Grid.SelectionBackColor = Color.FromArgb(87, 104, 169);
            gridStyleSheet.Grid.SelectionForeColor = Color.Black;
            gridStyleSheet.Grid.InactiveSelectionBackColor = Color.FromArgb(176, 183, 214);
            gridStyleSheet.Grid.InactiveSelectionForeColor = Color.Black;
            gridStyleSheet.Grid.GridLineColor = Color.LightGray;

            gridStyleSheet.FixedFooter.ForeColor = Color.FromArgb(23, 40, 111);
            gridStyleSheet.FixedFooter.BackColor = Color.FromArgb(246, 246, 251);
            // Bold variant of the 8.25-point grid font; the fixed header below reuses this same
            // Font instance rather than creating its own.
            gridStyleSheet.FixedFooter.Font = new Font(gridStyleSheet.Grid.Font, FontStyle.Bold);
            gridStyleSheet.FixedHeader.ForeColor = gridStyleSheet.FixedFooter.ForeColor;
            gridStyleSheet.FixedHeader.BackColor = gridStyleSheet.FixedFooter.BackColor;
            gridStyleSheet.FixedHeader.Font = gridStyleSheet.FixedFooter.Font;

            gridStyleSheet.GridFooter.BackColor = Color.FromArgb(246, 246, 251);
            gridStyleSheet.GridHeader.BackColor = gridStyleSheet.GridFooter.BackColor;

            gridStyleSheet.ColumnManagerRow.BackColor = Color.FromArgb(232, 233, 239);
            gridStyleSheet.ColumnManagerRow.ForeColor = Color.FromArgb(136, 53, 1);
            gridStyleSheet.ColumnManagerRow.Font = new Font(gridStyleSheet.Grid.Font, FontStyle.Bold);
            gridStyleSheet.RowSelectorPane.BackColor = gridStyleSheet.ColumnManagerRow.BackColor;

            gridStyleSheet.GroupByRow.BackColor = Color.FromArgb(197, 197, 201);
            // Group-by cells take the column manager row's colors and font, so grouped column
            // tiles look like the column headers.
            gridStyleSheet.GroupByRow.CellBackColor = gridStyleSheet.ColumnManagerRow.BackColor;
            gridStyleSheet.GroupByRow.CellForeColor = gridStyleSheet.ColumnManagerRow.ForeColor;
            gridStyleSheet.GroupByRow.CellFont = gridStyleSheet.ColumnManagerRow.Font;
            gridStyleSheet.GroupMargin.BackColor = Color.FromArgb(236, 236, 241);
            gridStyleSheet.GroupManagerRow.BackColor = gridStyleSheet.GroupMargin.BackColor;

            // Two data-row styles are added: the first sets both colors, the second sets only a
            // fore color.
            gridStyleSheet.DataRows.Add(new VisualGridElementStyle());
            gridStyleSheet.DataRows[0].ForeColor = Color.FromArgb(23, 40, 111);
            gridStyleSheet.DataRows[0].BackColor = Color.FromArgb(254, 235, 200);
            gridStyleSheet.DataRows.Add(new VisualGridElementStyle());
            gridStyleSheet.DataRows[1].ForeColor = Color.FromArgb(29, 50, 139);

            XceedGridContainer.GridStyleSheet = gridStyleSheet;
        }

        /// <summary>
        /// A single instance shared by every container and by any outside code, so changing its
        /// properties later changes what every later ApplyStyleSheet call applies.
        /// </summary>
        public static readonly StyleSheet GridStyleSheet;

        /// <summary>
        /// Throws ArgumentNullException for null; otherwise applies the shared sheet to the whole
        /// grid.
        /// </summary>
        public static void SetGridStyle( GridControl gridControl )
        {
            if( gridControl == null )
                throw new ArgumentNullException( "gridControl" );

            gridControl.ApplyStyleSheet( XceedGridContainer.GridStyleSheet );
        }

        public static void SetGridStyle( DetailGrid detailGrid )
        {
            if( detailGrid == null )
                throw new ArgumentNullException( "detailGrid" );

            detailGrid.ApplyStyleSheet( XceedGridContainer.GridStyleSheet );
        }

        /// <summary>
        /// Styles a combo box's drop-down grid but keeps its original border style, which the sheet
        /// would otherwise set to None. It also copies the focused selection colors into the
        /// inactive ones, so the highlighted item keeps its color when the drop-down loses focus.
        /// </summary>
        public static void SetWinComboBoxStyle( WinComboBox winComboBox )
        {
            if( winComboBox == null )
                throw new ArgumentNullException( "winComboBox" );

            GridControl dropDownGrid = winComboBox.DropDownControl;
            // Captured before the sheet is applied, because the sheet overwrites BorderStyle; it
            // is restored at the end.
            BorderStyle borderStyle = dropDownGrid.BorderStyle;

            XceedGridContainer.SetGridStyle( dropDownGrid );

            dropDownGrid.InactiveSelectionBackColor = dropDownGrid.SelectionBackColor;
            dropDownGrid.InactiveSelectionForeColor = dropDownGrid.SelectionForeColor;
            dropDownGrid.BorderStyle = borderStyle;
        }

        public XceedGridContainer()
        {
            // UserPaint, Opaque and AllPaintingInWmPaint skip the background erase, so OnPaint
            // fills and draws everything itself; DoubleBuffer avoids flicker.
            SetStyle( ControlStyles.UserPaint | ControlStyles.Opaque
                | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true );

            // The 2-pixel padding keeps a docked child inset so the outline drawn in OnPaint stays
            // visible around it; SetGridRegion's corner cuts are sized for this inset.
            this.DockPadding.All = 2;
        }

        /// <summary>
        /// Hidden from the property grid and not serialized, so designer values are not written
        /// into form code; the property still works at run time.
        /// </summary>
        [
        Browsable( false ),
        DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )
        ]
        public override Color BackColor
        {
            get
            {
                return base.BackColor;
            }

            set
            {
                base.BackColor = value;
            }
        }

        /// <summary>
        /// Re-declared read-only and hidden so the padding set in the constructor is not
        /// overwritten by designer-serialized values; the returned edges object can still be
        /// changed in code.
        /// </summary>
        [
        Browsable( false ),
        DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )
        ]
        public new DockPaddingEdges DockPadding
        {
            get
            {
                return base.DockPadding;
            }
        }

        /// <summary>
        /// Clips a newly added grid before the base raises ControlAdded; SetGridRegion leaves a
        /// grid that is not docked Fill unchanged.
        /// </summary>
        protected override void OnControlAdded( ControlEventArgs e )
        {
            GridControl gridControl = e.Control as GridControl;

            if( gridControl != null )
                this.SetGridRegion( gridControl );

            base.OnControlAdded( e );
        }

        protected override void OnPaint( PaintEventArgs e )
        {
            Rectangle r = this.ClientRectangle;

            // A Transparent back color skips the fill entirely.
            if( this.BackColor != Color.Transparent )
            {
                using( SolidBrush brush = new SolidBrush( this.BackColor ) )
                {
                    e.Graphics.FillRectangle( brush, r );
                }
            }

            Size arcSize = new Size( 9, 9 );
            // Shrinks the rectangle by one so the right and bottom arcs fall on the last pixel
            // column and row. For a 100x50 client area Right becomes 99, and the top-right arc's
            // 9x9 box spans x 90 to 99.
            r.Width--;
            r.Height--;

            GraphicsPath path = new GraphicsPath();
            // The four 90-degree arcs run clockwise: top-left from 180, top-right from 270,
            // bottom-right from 0 and bottom-left from 90; CloseFigure joins them with the
            // straight edges.
            path.AddArc( r.X, r.Y, arcSize.Width, arcSize.Height, 180, 90 );
            path.AddArc( r.Right - arcSize.Width, r.Y, arcSize.Width, arcSize.Height, 270, 90 );
            path.AddArc( r.Right - arcSize.Width, r.Bottom - arcSize.Height, arcSize.Width, arcSize.Height, 0, 90 );
            path.AddArc( r.X, r.Bottom - arcSize.Height, arcSize.Width, arcSize.Height, 90, 90 );
            path.CloseFigure();

            r.Width++;
            r.Height++;

            using( Pen pen = new Pen( Color.FromArgb( 188, 188, 198 ) ) )
            {
                // The Graphics object is shared with the base paint code, so the smoothing mode is
                // restored in finally even if drawing throws.
                SmoothingMode oldSmoothingMode = e.Graphics.SmoothingMode;

                try
                {
                    e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
                    e.Graphics.DrawPath( pen, path );
                }
                finally
                {
                    e.Graphics.SmoothingMode = oldSmoothingMode;
                }
            }
            path.Dispose();

            base.OnPaint( e );
        }

        /// <summary>
        /// PerformLayout runs first so the docked grid already has its new size when SetGridRegion
        /// reads its ClientRectangle; passing null makes SetGridRegion look the grid up among the
        /// children.
        /// </summary>
        protected override void OnResize( EventArgs e )
        {
            this.PerformLayout();
            this.SetGridRegion( null );
            base.OnResize( e );
        }

        /// <summary>
        /// Gives a fill-docked grid a region with three pixels cut from each corner, so its corners
        /// do not paint over the rounded outline. With null it uses the first GridControl among
        /// Controls; with no grid, or a grid not docked Fill, it returns without change.
        /// </summary>
        private void SetGridRegion( GridControl gridControl )
        {
            if( gridControl == null )
            {
                foreach( Control control in this.Controls )
                {
                    gridControl = control as GridControl;

                    if( gridControl != null )
                        break;
                }
            }

            if( gridControl == null || gridControl.Dock != DockStyle.Fill )
                return;

            Rectangle r = gridControl.ClientRectangle;
            Region oldRegion = gridControl.Region;
            Region newRegion = new Region( r );

            // Each corner loses a 2x1 strip on the edge row and one pixel on the next row. At
            // top-left that is (0,0), (1,0) and (0,1); for a 96x46 grid the bottom-right cut is
            // (94,45), (95,45) and (95,44).
            newRegion.Exclude( new Rectangle( r.X, r.Y, 2, 1 ) );
            newRegion.Exclude( new Rectangle( r.X, r.Y + 1, 1, 1 ) );
            newRegion.Exclude( new Rectangle( r.X, r.Bottom - 1, 2, 1 ) );
            newRegion.Exclude( new Rectangle( r.X, r.Bottom - 2, 1, 1 ) );
            newRegion.Exclude( new Rectangle( r.Right - 2, r.Y, 2, 1 ) );
            newRegion.Exclude( new Rectangle( r.Right - 1, r.Y + 1, 1, 1 ) );
            newRegion.Exclude( new Rectangle( r.Right - 2, r.Bottom - 1, 2, 1 ) );
            newRegion.Exclude( new Rectangle( r.Right - 1, r.Bottom - 2, 1, 1 ) );

            // The grid gets the new region before the old one is disposed, so the control never
            // holds a disposed Region.
            gridControl.Region = newRegion;

            if( oldRegion != null )
            {
                oldRegion.Dispose();
            }
        }
    }
}
