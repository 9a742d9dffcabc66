using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.Survey.UI.Controls
{
  /// <summary>
  /// The MapToolStrip class, inherited from ToolStrip, optimizes the shows.
  /// </summary>
  public class MapToolStrip : ToolStrip
  {
    /// <summary>
    /// The background color of tool strip.
    /// </summary>
    private Color themeColor = Color.FromArgb(255, 244, 244, 244);

    /// <summary>
    /// Initializes a new instance of the MapToolStrip class.
    /// </summary>
    public MapToolStrip()
    {
      // Both constructors must set the same styles and renderer; a change to one belongs in the
      // other.
      SetStyle(ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);

      // A fresh color table is used, so its GradientEnd stays at its default unless it is replaced
      // through the renderer.
      Renderer = new MapToolStripProfessionalRenderer(new MapProfessionalColorTable());
    }

    /// <summary>
    /// Initializes a new instance of the MapToolStrip class, using the specified items.
    /// </summary>
    /// <param name="items">An array of self-sizing controls to display in the control</param>
    public MapToolStrip(params ToolStripItem[] items)
      : base(items)
    {
      SetStyle(ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);

      Renderer = new MapToolStripProfessionalRenderer(new MapProfessionalColorTable());
    }

    /// <summary>
    /// Gets or sets the background color of the tool strip.
    /// </summary>
    /// <remarks>A <see cref="System.Drawing.Color"/> equal to the background color of the tool strip.</remarks>
    public Color ThemeColor
    {
      get
      {
        return themeColor;
      }
      set
      {
        themeColor = value;
        // Before the handle exists there is nothing to repaint, and the first paint picks up the
        // stored value.
        if (IsHandleCreated)
        {
          Refresh();
        }
      }
    }

    /// <summary>
    /// The method ToolStrip.OnPaint, paints a white background, a gradient band in the theme color at the top and a border.
    /// </summary>
    /// <param name="e">A PaintEventArgs that contains the event data</param>
    protected override void OnPaint(PaintEventArgs e)
    {
      // Step one fills the whole control white, so nothing from the parent shows through.
      Rectangle workingArea = new Rectangle(0, 0, Width, Height);
      Color whiteColor = Color.FromArgb(255, 255, 255, 255);
      using (SolidBrush backgroud = new SolidBrush(whiteColor))
      {
        e.Graphics.FillRectangle(backgroud, workingArea);
      }

      // Step two paints an 8 pixel band across the top, shading from a darkened theme color at the
      // top edge to the theme color itself.
      Rectangle themeArea = new Rectangle(0, 0, workingArea.Width, 8);
      Point theBegin = new Point(0, 0);
      Point theEnd = new Point(0, 8);
      using (LinearGradientBrush theBrush = new LinearGradientBrush(theBegin, theEnd, ControlPaint.Dark(themeColor, 0.2f), themeColor))
      {
        e.Graphics.FillRectangle(theBrush, themeArea);
      }

      // The items are painted after the fills so that they sit on top of the white background and
      // the band.
      base.OnPaint(e);

      // The border is drawn last so that items painted by the base class cannot cover it.
      using (Pen outlineBorder = new Pen(ControlPaint.Dark(themeColor, 0.19f)))
      {
        e.Graphics.DrawRectangle(outlineBorder, 0, 0, Width - 1.3f, Height - 1.2f);
      }
    }

    /// <summary>
    /// The method ToolStrip.OnPaintBackground.
    /// </summary> 
    /// <param name="e">A PaintEventArgs that contains the event data</param>
    protected override void OnPaintBackground(PaintEventArgs e)
    {
    }
  }

  /// <summary>
  /// The MapProfessionalColorTable class, inherited from the ProfessionalColorTable,
  /// specifies how the foreground objects are rendered.
  /// </summary>
  public class MapProfessionalColorTable : ProfessionalColorTable
  {
    /// <summary>
    /// The background color of tool strip.
    /// </summary>
    private Color gradientEnd = Color.FromArgb(22, 165, 236);

    /// <summary>
    /// Initializes a new instance of the MapProfessionalColorTable class.
    /// </summary>
    public MapProfessionalColorTable()
    {
    }

    /// <summary>
    /// Initializes a new instance of the MapProfessionalColorTable class, using the specified color.
    /// </summary>
    /// <param name="gradientEnd">The ending color to use in rendering the professional ToolStrip</param>
    public MapProfessionalColorTable(Color gradientEnd)
    {
      this.gradientEnd = gradientEnd;
    }

    /// <summary>
    /// Gets and sets the background color of the tool strip.
    /// </summary>
    /// <remarks>A <see cref="System.Drawing.Color"/> equal to the background color of the tool strip.</remarks>
    public Color GradientEnd
    {
      get
      {
        return gradientEnd;
      }
      set
      {
        gradientEnd = value;
      }
    }

    /// <summary>
    /// Gets the middle color to use for "on" highlight gradients.
    /// </summary>
    internal Color GradientMiddle
    {
      get
      {
        // Recomputed on every read, so it always follows the current GradientEnd.
        return ControlPaint.Light(gradientEnd, 0.62f);
      }
    }

    /// <summary>
    /// Gets the first color to use for "on" highlight gradients.
    /// </summary>
    internal Color GradientBegin
    {
      get
      {
        return ControlPaint.Light(gradientEnd, 1.12f);
      }
    }

    /// <summary>
    /// The method ProfessionalColorTable.ButtonCheckedGradientEnd.
    /// </summary>
    /// <returns><b>ButtonCheckedGradientEnd</b> color.</returns>
    public override Color ButtonCheckedGradientEnd
    {
      get
      {
        return GradientEnd;
      }
    }

    /// <summary>
    /// The method ProfessionalColorTable.ButtonCheckedGradientMiddle.
    /// </summary>
    /// <returns><b>ButtonCheckedGradientMiddle</b> color.</returns>
    public override Color ButtonCheckedGradientMiddle
    {
      get
      {
        return GradientMiddle;
      }
    }

    /// <summary>
    /// The method ProfessionalColorTable.ButtonCheckedGradientBegin.
    /// </summary>
    /// <returns><b>ButtonCheckedGradientBegin</b> color.</returns>
    public override Color ButtonCheckedGradientBegin
    {
      get
      {
        return GradientBegin;
      }
    }

    /// <summary>
    /// The method ProfessionalColorTable.ButtonPressedGradientEnd.
    /// </summary>
    /// <returns><b>ButtonPressedGradientEnd</b> color.</returns>
    public override Color ButtonPressedGradientEnd
    {
      get
      {
        return GradientEnd;
      }
    }

    /// <summary>
    /// The method ProfessionalColorTable.ButtonPressedGradientMiddle.
    /// </summary>
    /// <returns><b>ButtonPressedGradientMiddle</b> color.</returns>
    public override Color ButtonPressedGradientMiddle
    {
      get
      {
        return GradientMiddle;
      }
    }

    /// <summary>
    /// The method ProfessionalColorTable.ButtonPressedGradientBegin.
    /// </summary>
    /// <returns><b>ButtonPressedGradientBegin</b> color.</returns>
    public override Color ButtonPressedGradientBegin
    {
      get
      {
        return GradientBegin;
      }
    }

    /// <summary>
    /// The method ProfessionalColorTable.ButtonSelectedGradientEnd.
    /// </summary>
    /// <returns><b>ButtonSelectedGradientEnd</b> color.</returns>
    public override Color ButtonSelectedGradientEnd
    {
      get
      {
        return GradientEnd;
      }
    }

    /// <summary>
    /// The method ProfessionalColorTable.ButtonSelectedGradientMiddle.
    /// </summary>
    /// <returns><b>ButtonSelectedGradientMiddle</b> color.</returns>
    public override Color ButtonSelectedGradientMiddle
    {
      get
      {
        return GradientMiddle;
      }
    }

    /// <summary>
    /// The method ProfessionalColorTable.ButtonSelectedGradientBegin.
    /// </summary>
    /// <returns><b>ButtonSelectedGradientBegin</b> color.</returns>
    public override Color ButtonSelectedGradientBegin
    {
      get
      {
        return GradientBegin;
      }
    }
  }

  /// <summary>
  /// The MapToolStripProfessionalRenderer class, inherited from the ToolStripProfessionalRenderer,
  /// specifies the the controls render their background and foreground.
  /// </summary>
  public class MapToolStripProfessionalRenderer : ToolStripProfessionalRenderer
  {
    /// <summary>
    /// Initializes a new instance of the MapToolStripProfessionalRenderer class.
    /// </summary>
    public MapToolStripProfessionalRenderer()
      : base()
    {
    }

    /// <summary>
    /// Initializes a new instance of the MapToolStripProfessionalRenderer class using the supplied <see cref="T:System.Windows.Forms.ProfessionalColorTable"/>.
    /// </summary>
    /// <param name="colors"><see cref="T:System.Windows.Forms.ProfessionalColorTable"/> for the object</param>
    public MapToolStripProfessionalRenderer(ProfessionalColorTable colors)
      : base(colors)
    {
    }
  }
}
