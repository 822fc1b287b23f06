/*
 * Draws a container with a one-pixel rounded border and a caption sitting on its top edge, with
 * the border broken behind the caption. Each appearance property stores a field and repaints on
 * change, and is paired with designer ShouldSerialize and Reset methods that compare against
 * static defaults. OnPaint builds the border path, draws the caption, then clips the caption out
 * and strokes the border inside a graphics container.
 */
using System;
using System.Drawing;
using System.Security.Permissions;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Design;

namespace UpdateConfig
{
  /// <summary>
  /// The parent designer lets other controls be dropped into the box at design time.
  /// </summary>
  [Designer("System.Windows.Forms.Design.ParentControlDesigner, System.Design, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
  public class  XceedGroupBox : Control
  {
    private static readonly Size DefaultCornerSize = new Size(4, 4);
    private static readonly Color DefaultBorderColor = Color.FromArgb(188, 188, 198);
    private static readonly Font DefaultTextFont = new Font("Verdana", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
    private static readonly Color DefaultTextColor = Color.FromArgb(216, 84, 2);

    private Size m_cornerSize = DefaultCornerSize;
    private Color m_borderColor = DefaultBorderColor;
    private Font m_textFont = DefaultTextFont;
    private Color m_textColor = DefaultTextColor;

    public XceedGroupBox()
    {
        // UserPaint sends all drawing through OnPaint, and ResizeRedraw repaints the whole border
        // on resize rather than only the newly exposed strip.
        SetStyle(ControlStyles.ContainerControl | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.SupportsTransparentBackColor, true);
        // Kept out of focus and the tab order, so keyboard focus goes to the child controls.
        SetStyle(ControlStyles.Selectable, false);
        TabStop = false;
    }

    // Properties
    public Size CornerSize
    {
      get
      {
        return m_cornerSize;
      }
      set
      {
        m_cornerSize = value;
        Invalidate();
      }
    }

    /// <summary>
    /// The designer finds this method by name and writes the value to generated code only when it
    /// differs from the default.
    /// </summary>
    private bool ShouldSerializeCornerSize()
    {
      return m_cornerSize != DefaultCornerSize;
    }

    private void ResetCornerSize()
    {
      m_cornerSize = DefaultCornerSize;
      Invalidate();
    }

    public Color  BorderColor
    {
      get
      {
        return m_borderColor;
      }
      set
      {
        m_borderColor = value;
        Invalidate();
      }
    }

    private bool ShouldSerializeBorderColor()
    {
      return m_borderColor != DefaultBorderColor;
    }

    private void ResetBorderColor()
    {
      m_borderColor = DefaultBorderColor;
      Invalidate();
    }

    public override string Text
    {
      get
      {
        return base.Text;
      }
      set
      {
        base.Text = value;
        Invalidate();
      }
    }

    public Font TextFont
    {
      get
      {
        return m_textFont;
      }
      set
      {
        m_textFont = value;
        Invalidate();
      }
    }

    /// <summary>
    /// Font has no equality operator, so this compares instances: any font other than the shared
    /// default object is serialized.
    /// </summary>
    private bool ShouldSerializeTextFont()
    {
      return DefaultTextFont != m_textFont;
    }

    private void ResetTextFont()
    {
      m_textFont = DefaultTextFont;
      Invalidate();
    }

    public Color TextColor
    {
      get
      {
        return m_textColor;
      }
      set
      {
        m_textColor = value;
        Invalidate();
      }
    }

    private bool ShouldSerializeTextColor()
    {
      return m_textColor != DefaultTextColor;
    }

    private void ResetTextColor()
    {
      m_textColor = DefaultTextColor;
      Invalidate();
    }

    // Methods
    protected override void OnPaint(PaintEventArgs  e)
    {
        Rectangle rcClient = ClientRectangle;
        // This is the integer half of the control Font's height, rounded up first: 13.3 px gives
        // 14 / 2 = 7, so the border starts 7 px down.
        int textOffset = (int)Math.Ceiling((double)Font.GetHeight(e.Graphics)) / 2;
        rcClient.Y += textOffset;
        rcClient.Height -= textOffset;
        // The rectangle shrinks by one so the right and bottom strokes of the 1-pixel pen stay
        // visible: a 200 by 100 client becomes (0, 7) sized 199 by 92.
        rcClient.Width--;
        rcClient.Height--;

        GraphicsPath pPath = new GraphicsPath();
        // Arcs need both corner dimensions to be positive; otherwise a plain rectangle is drawn.
        if ((m_cornerSize.Height > 0) && (m_cornerSize.Width > 0))
        {
            Size Arcsz = new Size(m_cornerSize.Width * 2,
                                    m_cornerSize.Height * 2);
            // Arc boxes are twice the corner size. Each AddArc joins the previous arc with a
            // straight edge, and CloseFigure adds the last edge.
            pPath.AddArc(rcClient.X,rcClient.Y,
                            Arcsz.Width,Arcsz.Height,180,90);
            pPath.AddArc(rcClient.Right - Arcsz.Width,rcClient.Y,
                            Arcsz.Width,Arcsz.Height,270,90);
            pPath.AddArc(rcClient.Right - Arcsz.Width,
                            rcClient.Bottom - Arcsz.Height,
                            Arcsz.Width,Arcsz.Height,0,90);
            pPath.AddArc(rcClient.X, rcClient.Bottom - Arcsz.Height,
                            Arcsz.Width,Arcsz.Height,90,90);
        }
        else
        {
            pPath.AddRectangle(rcClient);
        }
        pPath.CloseFigure();

        rcClient.Width++;
        rcClient.Height++;

        Rectangle textBounds = Rectangle.Empty;
        using (Brush textBrush =
            new SolidBrush(m_textColor))
        {
            // The caption inset is at least 10 px: 4 by 4 corners give max(10, 7) = 10 and a wrap
            // width of 200 - 20 = 180.
            int textX = Math.Max(10,
                CornerSize.Width + 3);
            int textWidth = rcClient.Width - (textX * 2);
            string sText = Text;

            if ((sText != null) && (sText.Length > 0))
            {
                SizeF size = e.Graphics.MeasureString(sText,
                    m_textFont,textWidth);

                textBounds = new Rectangle(textX - 2, 0,
                    (int)Math.Ceiling(size.Width),
                    (int)Math.Ceiling(size.Height));

                e.Graphics.DrawString(sText, m_textFont, textBrush,
                    textBounds);
            }
        }

        // The container scopes the clip and smoothing changes, and EndContainer restores them
        // before base.OnPaint raises Paint.
        GraphicsContainer  cont = e.Graphics.BeginContainer();
        try
        {
            if (!textBounds.IsEmpty)
            {
                // Trim 2 px on the left, then widen 1 px on each side: a caption at x 8 with width
                // 60 leaves a border gap from 9 to 69.
                textBounds.X += 2;
                textBounds.Width -= 2;
                textBounds.Inflate(1, 0);

                e.Graphics.SetClip(textBounds,
                    CombineMode.Exclude);
            }

            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            using (Pen borderPen = new Pen(m_borderColor, 1f))
            {
                e.Graphics.DrawPath(borderPen, pPath);
            }

        }
        finally
        {
            e.Graphics.EndContainer(cont);
        }
        pPath.Dispose();
        // Base.OnPaint (e)
        base.OnPaint(e);
    }
  }
  // UpdateConfig.XceedGroupBox
}
