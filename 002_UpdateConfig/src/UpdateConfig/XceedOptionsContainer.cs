/*
 * A panel that fills its whole client area with its back color on each paint and keeps 8 pixels of
 * dock padding at the bottom. The back color and padding are hidden from the designer, so their
 * values come from code.
 */
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

using Xceed.Editors;

namespace UpdateConfig
{
    /// <summary>
    /// The XceedOptionsContainer is based on the WinPanel, paints its own background
    /// and keeps a padding at the bottom.
    /// </summary>
    public class XceedOptionsContainer : WinPanel
    {
        public XceedOptionsContainer()
        {
            // With Opaque and AllPaintingInWmPaint the background erase is skipped, so the fill in
            // OnPaint is what clears the panel.
            SetStyle( ControlStyles.UserPaint | ControlStyles.Opaque
                | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true );

            // Leaves 8 pixels below docked children.
            this.DockPadding.Bottom = 8;
        }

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

        protected override void OnPaint( PaintEventArgs e )
        {
            Rectangle r = this.ClientRectangle;

            using( SolidBrush brush = new SolidBrush( this.BackColor ) )
            {
                e.Graphics.FillRectangle( brush, r );
            }

            base.OnPaint( e );
        }
    }
}
