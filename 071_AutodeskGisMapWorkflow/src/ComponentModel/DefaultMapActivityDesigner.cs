using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Workflow.ComponentModel.Serialization;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// Workflow activity designer class 
    /// </summary>
    [Serializable]
    [ActivityDesignerTheme(typeof(DefaultMapActivityDesignerTheme))]
    public class DefaultMapActivityDesigner : ActivityDesigner, IMapActivityDesigner
    {
        #region protected members

        /// <summary>
        /// Frame margin size
        /// </summary>
        protected static readonly int FrameMargin = 5;

        /// <summary>
        /// Activity title icon size
        /// </summary>
        protected static readonly int TitleIconSize = 16;

        /// <summary>
        /// Activity title icon position interval
        /// </summary>
        protected static readonly int TitleIconInterval = 3;

        /// <summary>
        /// Activity validate icon size
        /// </summary>
        protected static readonly int ValidateGlyphImageSize = 16;

        /// <summary>
        /// Activity status icon size
        /// </summary>
        protected static readonly int StatusGlyphImageSize = 16;

        /// <summary>
        /// Text height for drawingg the display parameters
        /// </summary>
        protected static readonly int TextHeight = 13;

        /// <summary>
        /// Title text height
        /// </summary>
        protected static readonly int TitleTextHeight = 16;

        /// <summary>
        /// Maxmum length for displaing parameters
        /// </summary>
        protected static readonly int MaxTextWidth = 210;

        /// <summary>
        /// Minmum height of text canvas
        /// </summary>
        protected static readonly int MinTextAreaHeight = 2 * DefaultMapActivityDesigner.TextHeight;

        /// <summary>
        /// Maximum showing image height
        /// </summary>
        protected static readonly int MaxImageHeight = 30;

        /// <summary>
        /// Width of common glyph rectangle, it uses for "validate", "status" and "some other" glyph rect.
        /// The height of designer will be greater than the height of common glyph rectangle.
        /// </summary>
        protected static readonly int GlyphRectWidth = 20;

        /// <summary>
        /// Width of the content Icon of glyph
        /// </summary>
        protected static readonly int GlyphImageSize = 16;

        /// <summary>
        /// The interval between two neighbourhood glyph images
        /// </summary>
        protected static readonly int GlyphInterval = (DefaultMapActivityDesigner.GlyphRectWidth - DefaultMapActivityDesigner.GlyphImageSize) / 2;

        /// <summary>
        /// Minmum height of "some other" glyphs rect
        /// </summary>
        protected static readonly int MinGlyphRectHeight = GlyphImageSize * 4 + GlyphInterval * 5;

        /// <summary>
        /// Minmum height of frame rect
        /// </summary>
        protected static readonly int MinFrameHeight = DefaultMapActivityDesigner.MinTextAreaHeight + DefaultMapActivityDesigner.FrameMargin;

        /// <summary>
        /// Width of designer
        /// </summary>
        protected static readonly int FrameWidth = 2 * DefaultMapActivityDesigner.FrameMargin + 
                                                  DefaultMapActivityDesigner.TitleIconSize + 
                                                  DefaultMapActivityDesigner.TitleIconInterval +
                                                  DefaultMapActivityDesigner.MaxTextWidth +
                                                  DefaultMapActivityDesigner.ValidateGlyphImageSize + 
                                                  DefaultMapActivityDesigner.GlyphRectWidth;

        #region Pubic Attributes

        /// <summary>
        /// font of display paramters
        /// </summary>
        private Font _font;

        /// <summary>
        /// base color of rectangle
        /// </summary>
        private Color _baseColor;

        /// <summary>
        /// lighting color of rectangle while lighting is true
        /// </summary>
        private Color _lightingColor;

        /// <summary>
        /// mouse in color of rectangle while mouseIn is true
        /// </summary>
        private Color _mouseInColor;

        /// <summary>
        /// text color of display text color
        /// </summary>
        private Color _textColor;

        /// <summary>
        /// Background color of glyph rectangle
        /// </summary>
        private Color _glyphBackgroundColor;
        
        /// <summary>
        /// Map sequence activity shown by this designer
        /// </summary>
        protected MapSequence mapSequence;

        /// <summary>
        /// Display text font
        /// </summary>
        protected Font TextFont
        {
            get
            {
                return _font;
            }
            set
            {
                _font = value;
            }
        }

        /// <summary>
        /// Base color of rectangle
        /// </summary>
        protected Color BaseColor
        {
            get{ return _baseColor; } 
            set{ _baseColor = value; }
        }

        /// <summary>
        /// Lighting color of rectangle while lighting is true
        /// </summary>
        protected Color LightingColor
        {
            get { return _lightingColor; }
            set { _lightingColor = value; }
        }

        /// <summary>
        /// Mouse in color of rectangle while mouseIn is true
        /// </summary>
        protected Color MouseInColor
        {
            get
            {
                return _mouseInColor;
            }
            set
            {
                _mouseInColor = value;
            }
        }

        /// <summary>
        /// Text color of display text color
        /// </summary>
        protected Color TextColor
        {
            get
            {
                return _textColor;
            }
            set
            {
                _textColor = value;
            }
        }

        /// <summary>
        ///  Background color of glyph rectangle
        /// </summary>
        protected Color GlyphBackgroundColor
        {
            get
            {
                return _glyphBackgroundColor;
            }
            set
            {
                _glyphBackgroundColor = value;
            }
        }

        /// <summary>
        /// Glype of configuration
        /// </summary>
        protected internal Rectangle ShowInputGlyphRect
        {
            get
            {
                Rectangle rect = this.Bounds;
                // The side buttons sit in the 20 px strip right of the frame. They start 18 px in
                // from the right edge, so a 2 px gap remains on each side of the 16 px icon.
                return new Rectangle(rect.Right - GlyphInterval - GlyphImageSize,
                Bounds.Top + GlyphInterval, GlyphImageSize, GlyphImageSize);
            }
        }

        /// <summary>
        /// Glype of configuration
        /// </summary>
        protected internal Rectangle DeleteGlyphRect
        {
            get
            {
                Rectangle rect = this.Bounds;
                // Each side button is one icon plus one gap below the last: tops at +2, +20, +38
                // and +56. Changing GlyphImageSize or GlyphInterval moves all four, and
                // MinGlyphRectHeight must still cover the last one.
                return new Rectangle(rect.Right - GlyphInterval - GlyphImageSize,
                Bounds.Top + GlyphInterval * 2 + GlyphImageSize, GlyphImageSize, GlyphImageSize);
            }
        }

        /// <summary>
        /// Glype of configuration
        /// </summary>
        protected internal Rectangle PromptAtRuntimeGlyphRect
        {
            get
            {
                Rectangle rect = this.Bounds;
                return new Rectangle(rect.Right - GlyphInterval - GlyphImageSize,
                Bounds.Top + GlyphInterval * 3 + GlyphImageSize*2, GlyphImageSize, GlyphImageSize);
            }
        }

        /// <summary>
        /// Glype of configuration
        /// </summary>
        protected internal Rectangle DisableGlyphRect
        {
            get
            {
                Rectangle rect = this.Bounds;
                return new Rectangle(rect.Right - GlyphInterval - GlyphImageSize,
                Bounds.Top + GlyphInterval * 4 + GlyphImageSize * 3, GlyphImageSize, GlyphImageSize);
            }
        }

        /// <summary>
        /// Glype of validate
        /// </summary>
        protected internal Rectangle ValidateGlyphRect
        {
            get
            {
                Rectangle rect = this.Bounds;
                // This sits inside the frame, left of the side strip: 5 + 16 + 20 = 41 px in from
                // the designer's right edge, level with the title row.
                return new Rectangle(rect.Right - FrameMargin - ValidateGlyphImageSize - GlyphRectWidth,
                Bounds.Top +  FrameMargin, ValidateGlyphImageSize, ValidateGlyphImageSize);
            }
        }

        /// <summary>
        /// Glype of status icon
        /// </summary>
        protected internal Rectangle StatusGlyphRect
        {
            get
            {
                Rectangle rect = this.Bounds;
                return new Rectangle(rect.Right - FrameMargin - StatusGlyphImageSize - GlyphRectWidth,
                Bounds.Top + FrameMargin, StatusGlyphImageSize, StatusGlyphImageSize);
            }
        }
        #endregion

        /// <summary>
        /// Rectanlge of frame 
        /// </summary>
        private Rectangle _frameRect = Rectangle.Empty;

        /// <summary>
        /// Rectangle of title
        /// </summary>
        private Rectangle _titleRect = Rectangle.Empty;

        /// <summary>
        /// Rectangle of title icon
        /// </summary>
        private Rectangle _titleIconRect = Rectangle.Empty;
        #endregion

        #region constructor
        /// <summary>
        /// Constructor
        /// </summary>
        public DefaultMapActivityDesigner()
        {
            BaseColor = Color.FromArgb(253, 253, 253);
            LightingColor = Color.FromArgb(255, 228, 228, 228);
            MouseInColor = Color.FromArgb(205, 234, 248);
            TextColor = Color.FromArgb(101, 101, 101);
            GlyphBackgroundColor = Color.FromArgb(253, 253, 253);
            TextFont = new Font("Calibri", 9f);
        }

        #endregion

        #region overrides activitydesigner
        /// <summary>
        /// Initialize designer
        /// </summary>
        /// <param name="activity"></param>
        protected override void Initialize(Activity activity)
        {
            base.Initialize(activity);
            mapSequence = activity as MapSequence;
            if (mapSequence != null)
            {
                // The back-reference and the validation are set up at once, so the validation
                // state exists before the first paint and tooltip.
                mapSequence.Designer = this;
                mapSequence.ValidateActivity();
            }
        }

        /// <summary>
        /// Mouse in
        /// </summary>
        private bool mouseIn;

        /// <summary>
        /// If mouse in rectangle
        /// </summary>
        public bool IsMouseIn
        {
            get
            {
                return mouseIn;
            }
        }

        /// <summary>
        /// Activity status
        /// </summary>
        private ActivityExecutionStatus activityStatus;

        /// <summary>
        /// Activity status of wokflow instance
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public ActivityExecutionStatus ActivityStatus
        {
            get
            {
                return activityStatus;
            }
            set
            {
                activityStatus = value;
            }
        }

        /// <summary>
        /// Status text
        /// </summary>
        private string statusText;

        /// <summary>
        /// Status text
        /// </summary>
        public string StatusText
        {
            get
            {
                return statusText;
            }
            set
            {
                statusText = value;
            }
        }

        /// <summary>
        /// Wordkflow view
        /// </summary>
        public WorkflowView View
        {
            get
            {
                return this.ParentView;
            }
        }

        /// <summary>
        /// Glyph of designer
        /// </summary>
        protected override ActivityDesignerGlyphCollection Glyphs
                {
            get
            {
                // The base glyph list is rebuilt on every call. A config error glyph is replaced
                // by this designer's validate glyph only while the status is Initialized; in any
                // other status it is left out.
                ActivityDesignerGlyphCollection glyphs = new ActivityDesignerGlyphCollection();
                try
                {
                    foreach (DesignerGlyph item in base.Glyphs)
                    {
                        if (!(item is ConfigErrorGlyph))
                        {
                            glyphs.Add(item);
                        }
                        //Add validate glyph when execusion status is initialized.
                        else if (ActivityStatus == ActivityExecutionStatus.Initialized)
                        {
                             glyphs.Add(new ValidateGlyph(mapSequence, ValidateGlyphRect));
                        }
                    }

                    // The four side buttons are always added, whatever the status. Their hit areas
                    // are the same rectangles ShowTooltip checks, so tooltips and clicks line up.
                    glyphs.Add(new ShowInputGlyph(mapSequence, ShowInputGlyphRect));
                    glyphs.Add(new DeleteGlyph(mapSequence, DeleteGlyphRect));
                    glyphs.Add(new PromptAtRuntimeGlyph(mapSequence, PromptAtRuntimeGlyphRect));
                    glyphs.Add(new EnableDisableGlyph(mapSequence, DisableGlyphRect));
                }
                catch (Exception)
                {
                }
                return glyphs;
            }
        }

        /// <summary>
        /// Verbs of designer
        /// </summary>
        protected override ActivityDesignerVerbCollection Verbs
        {
            get
            {
                ActivityDesignerVerbCollection verbs = base.Verbs;
                if (mapSequence != null && mapSequence.GetVerbs() != null)
                {
                    foreach (ActivityDesignerVerb item in mapSequence.GetVerbs())
                    {
                        verbs.Add(item);
                    }
                }
                return verbs;
            }
        }

        /// <summary>
        /// Mouse enter
        /// </summary>
        protected override void OnMouseEnter(System.Windows.Forms.MouseEventArgs e)
        {
            base.OnMouseEnter(e);
            mouseIn = true;
            RefreshDesigner();
        }

        /// <summary>
        /// Mouse leave
        /// </summary>
        protected override void OnMouseLeave()
        {
            base.OnMouseLeave();
            mouseIn = false;
            RefreshDesigner();
        }

        /// <summary>
        /// Mouse click event on designer rectangle
        /// </summary>
        /// <param name="e"></param>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            // This acts only when the activity is not yet selected. A right click on an unselected
            // step first selects it, then opens the selection menu at the mouse position. A click
            // on a selected step gets only the base handling.
            ISelectionService selectionService = GetService(typeof(ISelectionService)) as ISelectionService;
            if (!selectionService.GetComponentSelected(this.Activity))
            {
                selectionService.SetSelectedComponents(new List<Activity> { this.Activity });
                if (e.Button == MouseButtons.Right)
                {
                    IMenuCommandService menuCommandService = GetService(typeof(IMenuCommandService)) as IMenuCommandService;
                    menuCommandService.ShowContextMenu(WorkflowMenuCommands.SelectionMenu, e.X, e.Y);
                }
            }
        }

        /// <summary>
        /// Show tool tip on need area
        /// </summary>
        /// <param name="location"></param>
        private bool ShowTooltip(Point location)
        {
            // The tooltip text is carried in Activity.Description. The side buttons are tested
            // before the validate glyph, and anywhere else the description reverts to the display
            // name.
            if (ShowInputGlyphRect.Contains(location))
            {
                Activity.Description = LocalizedStrings.GetString("EditParameters");
                return true;
            }
            if (DeleteGlyphRect.Contains(location))
            {
                Activity.Description = LocalizedStrings.GetString("DeleteActivity");
                return true;
            }
            if (PromptAtRuntimeGlyphRect.Contains(location))
            {
                Activity.Description = LocalizedStrings.GetString("PromptForParamsOrNotAtRuntime");
                return true;
            }
            if (DisableGlyphRect.Contains(location))
            {
                Activity.Description = LocalizedStrings.GetString("EnableOrDisableActivity");
                return true;
            }
            if (ValidateGlyphRect.Contains(location))
            {
                Dictionary<string, List<ErrorItem>> errorItems = ActivityHelper.GetMissingRequiredParamInfo(Activity);
                if (errorItems.Count > 0)
                {
                    StringBuilder sb = new StringBuilder();
                    // Only one problem is reported. It is the first error of the first section
                    // that has any: its own message if it has one, or else a "needs value" text
                    // using the property's display name, or its raw name if there is no display
                    // name.
                    foreach (string section in errorItems.Keys)
                    {
                        List<ErrorItem> errors = errorItems[section];
                        if (errors.Count > 0)
                        {
                            var error = errors[0];
                            if (!string.IsNullOrEmpty(error.Message))
                            {
                                sb.Append(error.Message);
                                break;
                            }
                            
                            PropertyInfo info = ActivityHelper.GetPropertyInfo(Activity.GetType().GetProperties(), error.PropertyName);
                            DisplayNameAttribute dpAtt = ReflectionUtils.GetAttribute<DisplayNameAttribute>(info);
                            string propName = error.PropertyName;
                            if (dpAtt != null && !string.IsNullOrEmpty(dpAtt.DisplayName))
                            {
                                propName = dpAtt.DisplayName;
                            }
                            sb.Append(string.Format(LocalizedStrings.GetString("ParamNeedsValue"), propName));
                            break;
                        }
                    }
                    // When there are no missing parameters the description is left as it was, yet
                    // the validate area still counts as handled.
                    Activity.Description = sb.ToString();
                }
                return true;
            }
            else
            {
                if (mapSequence != null)
                {
                    Activity.Description = mapSequence.DisplayName;
                }
                return false;
            }
        }

        /// <summary>
        /// Show tool tip if mouse in a special rectangle
        /// </summary>
        /// <param name="e"></param>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            // The description is updated before the base handling runs, so anything base reads
            // during this move sees the new text.
            ShowTooltip(e.Location);
            base.OnMouseMove(e);
        }

        /// <summary>
        /// Mouse double click on frame rectangle
        /// </summary>
        /// <param name="e"></param>
        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            if (mapSequence != null)
            {
                // Resetting the status to Initialized lets Glyphs show the validate glyph again.
                // The editor opens at the top-left of the edit button.
                ActivityStatus = ActivityExecutionStatus.Initialized;
                mapSequence.DisplayInputEditor(new Point(ShowInputGlyphRect.Left, ShowInputGlyphRect.Top));
            }
        }

        /// <summary>
        /// Total display of designer 
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        protected override Size OnLayoutSize(ActivityDesignerLayoutEventArgs e)
        {
            // Layout size is the fixed width of 275 and a height that follows the parameter count
            // and the display image, so adding a parameter or an image grows the box.
            return new Size(FrameWidth, DisplayHeight);
        }

        public override Size MinimumSize
        {
            get
            {
                // The height floor is the larger of the side strip and the text frame, 74 against
                // 31. The four 16 px side buttons with 2 px gaps always fit, the last one ending
                // 72 px below the top.
                return new Size(FrameWidth, Math.Max(MinGlyphRectHeight, MinFrameHeight));
            }
        }

        #endregion 

        #region drawing related

        /// <summary>
        /// Calculate frame rect size position
        /// </summary>
        protected virtual Rectangle FrameRect
        {
            get
            {
                Rectangle rect = Bounds;
                // The frame leaves the rightmost GlyphRectWidth (20 px) free for the side buttons.
                // At the fixed width of 275 the frame is 255 px wide.
                return new Rectangle(rect.X,
                                     Bounds.Y,
                                     Bounds.Size.Width - GlyphRectWidth, Bounds.Height);
            }
        }

        /// <summary>
        /// Calculate title text size position
        /// </summary>
        protected virtual Rectangle TitleRect
        {
            get
            {
                Rectangle frame = FrameRect;
                // The title starts after the margin, the icon and the gap, 24 px in, and runs 210
                // px. That leaves 16 px for the validate glyph and a 5 px margin before the 255 px
                // frame ends.
                return new Rectangle(frame.X + FrameMargin + TitleIconSize + TitleIconInterval,
                                     FrameRect.Y + FrameMargin, MaxTextWidth, TitleTextHeight);
            }
        }

        /// <summary>
        /// Calculate title icon rect position
        /// </summary>
        protected virtual Rectangle TitleIconRect
        {
            get
            {
                Rectangle frame = FrameRect;
                return new Rectangle(frame.X + FrameMargin, FrameRect.Y + FrameMargin,
                                     TitleIconSize, TitleIconSize);
            }
        }
        /// <summary>
        /// Initial desiger 
        /// </summary>
        protected virtual void InitialDesigner()
        {

            // Set activity designer location
            if (mapSequence != null && View != null)
            {
                // On every paint, the frame's top-right corner is converted to screen coordinates
                // and recorded for this activity, so the stored point follows scrolling and layout
                // changes.
                Point viewPoint = View.PointToScreen(new Point(FrameRect.Right, FrameRect.Top));
                MapSequence.AddActivityDesignerLocation(mapSequence, viewPoint);
            }
        }

        /// <summary>
        /// Draw frame rectangle
        /// </summary>
        /// <param name="graphics"></param>
        protected virtual void DrawFrameRectangle(Graphics graphics)
        {
            if (mouseIn)
            {
                // Only while hovering is the side strip drawn to the right of the frame. Otherwise
                // that area is left unpainted, and the side buttons are not drawn with a
                // background.
                DrawFrameRectangle(FrameRect, graphics, Color.White, MouseInColor);
                Rectangle glyphRect = new Rectangle(FrameRect.Right, FrameRect.Top, GlyphRectWidth, FrameRect.Height);
                DrawGlyphRect(glyphRect, graphics, 72, ExcludeDrawSide.Left);
            }
            else
            {
                DrawFrameRectangle(FrameRect, graphics, BaseColor, LightingColor);
            }
        }

        /// <summary>
        /// Draw sequence name and icon
        /// </summary>
        /// <param name="graphics"></param>
        protected virtual void DrawTitleAndIcon(Graphics graphics)
        {
            setGraphicsOptions(graphics);
            // The title uses a bold copy of the text font and is shortened with the omit symbol to
            // fit MaxTextWidth.
            Font boldTextFont = new Font(TextFont.Name, TextFont.Size, FontStyle.Bold);

            /// Draw title text
            string title = trimStringWithOmit(mapSequence != null ? mapSequence.DisplayName : "", graphics, boldTextFont, MaxTextWidth);
            graphics.DrawString(title, boldTextFont, Brushes.Black, TitleRect);
            boldTextFont.Dispose();

            /// Draw title icon
            Image image = ImageResourceHelper.GetDrawingImage(mapSequence.GetType());
            DrawTitleImage(image, graphics, TitleIconRect);
        }

        /// <summary>
        /// Draw parameters summary and other parameters indicator
        /// </summary>
        /// <param name="graphics"></param>
        protected virtual Rectangle DrawDisplayParameters(Graphics graphics)
        {
            //Draw text 
            setGraphicsOptions(graphics);
            return DrawText(mapSequence, graphics, TitleRect);            
        }

        /// <summary>
        /// Draw image if need
        /// </summary>
        /// <param name="graphics"></param>
        /// <param name="textRect"></param>
        protected virtual void DrawDisplayImage(Graphics graphics, Rectangle textRect)
        {
            /// Draw image if image is not null.
            if (mapSequence.DisplayImage != null)
            {
                /// Shrink the image to the title width if it is wider.
                int imageWidth = mapSequence.DisplayImage.Width;
                // The width is capped at the title width (210) and the image is then centred. The
                // height is capped separately at 30, so a 300x50 image is drawn 210x30 and its
                // proportions change.
                if (TitleRect.Width < mapSequence.DisplayImage.Width)
                {
                    imageWidth = TitleRect.Width;
                }
                int imageLeft = TitleRect.Left + (TitleRect.Width - imageWidth) / 2;
                int imageHeight = Math.Min(mapSequence.DisplayImage.Height, MaxImageHeight);
                // The image goes one margin below the text area returned by DrawDisplayParameters.
                int imageTop = textRect.Top + textRect.Height + FrameMargin;
                graphics.DrawImage(mapSequence.DisplayImage, imageLeft, imageTop, imageWidth, imageHeight);
            }
        }

        /// <summary>
        /// Set graphic options to normal
        /// </summary>
        /// <param name="graphics"></param>
        private void setGraphicsOptions(Graphics graphics)
        {
            graphics.SmoothingMode = SmoothingMode.HighQuality;
            graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
        }

        /// <summary>
        /// Draw whole designer and its glyphs
        /// </summary>
        /// <param name="e"></param>
        protected override void OnPaint(ActivityDesignerPaintEventArgs e)
        {
            // Hidden designers skip both drawing and the location update done in InitialDesigner.
            if (!IsVisible)
            {
                return;
            }

            /// Initial designer
            InitialDesigner();

            /// Draw frame rectangle 
            DrawFrameRectangle(e.Graphics);
            /// Draw activity title and icon
            DrawTitleAndIcon(e.Graphics);
            /// Display parameters input and value
            Rectangle textRect = DrawDisplayParameters(e.Graphics);

            /// Draw image if need
            DrawDisplayImage(e.Graphics, textRect);
        }

        public virtual void RefreshDesigner()
        {
            // Layout is run first so that a changed parameter count or image resizes the box
            // before the repaint is requested.
            PerformLayout();

            this.Invalidate();
            this.RefreshDesignerActions();
            if (ParentView != null)
            {
                ParentView.Refresh();
            }
        }

        /// <summary>
        /// Calculate total height of all display paramters
        /// </summary>
        private int DisplayHeight
        {
            get
            {
                List<ParameterDisplayInfo> paramInfos = mapSequence.DisplayParameters;
                int paramCount = paramInfos.Count;
                // The height is two margins plus the title plus one 13 px row per parameter. With
                // 3 parameters that is 10 + 16 + 39 = 65; with none it is 26, which is raised to
                // MinFrameHeight of 31.
                int height = 2 * FrameMargin + TitleTextHeight + TextHeight * paramCount;
                height = Math.Max(MinFrameHeight, height);
                Image displayImage = mapSequence.DisplayImage;
                if (displayImage != null)
                {
                    // The image goes below a text area of at least MinTextAreaHeight, as DrawText
                    // returns it, and adds its height capped at MaxImageHeight plus a margin. A 50 px
                    // tall image on 3 parameters gives 65 + 30 + 5 = 100, on none 52 + 30 + 5 = 87.
                    // This must agree with DrawDisplayImage, which draws at the same capped height
                    // below the text.
                    int imageHeight = Math.Min(displayImage.Height, MaxImageHeight);
                    height = 2 * FrameMargin + TitleTextHeight + Math.Max(TextHeight * paramCount, MinTextAreaHeight) + imageHeight + FrameMargin;
                }
                return height;
            }
        }
        #endregion

        #region generality function

        /// <summary>
        /// Trim a string to fit a fix length, if the string length is greater than the fix one.
        /// </summary>
        /// <param name="str"></param>
        /// <param name="graphics"></param>
        /// <param name="font"></param>
        /// <param name="maxLength"></param>
        /// <returns></returns>
        private string trimStringWithOmit(string str, Graphics graphics, Font font, float maxLength)
        {
            string omit = string.Empty;
            // If the string fits, it is returned unchanged. Otherwise trailing characters are
            // dropped one at a time, each try ending in the omit symbol, until the result is
            // narrower than maxLength. If even one character plus the symbol is too wide, that
            // shortest form is returned. A one-character string that does not fit gives an empty
            // result.
            if (graphics.MeasureString(str, font).Width < maxLength)
            {
                omit = str;
            }
            else
            {
                string omitSymbol = LocalizedStrings.GetString("Omit");   
                for (int i = 0; i < str.Length - 1; i++)
                {
                    omit = str.Substring(0, str.Length - 1 - i) + omitSymbol;
                    if (graphics.MeasureString(omit, font).Width < maxLength)
                    {
                        break;
                    }
                }
            }
            return omit;
        }
        
        /// <summary>
        /// Draw activity summary, one row per display parameter with its name and value.
        /// </summary>
        /// <param name="activity"></param>
        /// <param name="graphics"></param>
        private Rectangle DrawText(MapSequence activity, Graphics graphics, Rectangle titleRect)
        {
            List<ParameterDisplayInfo> displayInfos = activity.DisplayParameters;
            // Rows start directly under the title line and step down 13 px each. The returned text
            // area is at least two rows tall, so the image offset stays stable for 0 or 1
            // parameters.
            Rectangle paramRect = new Rectangle(titleRect.X, titleRect.Y + TitleTextHeight, titleRect.Width, TextHeight);
            Rectangle textRect = new Rectangle(titleRect.X, titleRect.Y + TitleTextHeight, titleRect.Width, MinTextAreaHeight);
            Brush annotationBrush = new SolidBrush(TextColor);        
            Font paramNameFont = new Font(TextFont.Name, TextFont.Size - 1);
            Font boldTextFont = new Font(TextFont.Name, TextFont.Size - 1, FontStyle.Bold);
            int paramCount = 0;
            //Display parameter
            if (displayInfos != null)
            {
                foreach (ParameterDisplayInfo item in displayInfos)
                {
                    paramCount++;

                    //Draw param name
                    string paramName = null;
                    paramName = item.Name + LocalizedStrings.GetString("WorkflowTitleDelimiter");
                    // A row may run 226 px, 210 + 16, so it also uses the width under the validate
                    // glyph column.
                    paramRect.Width = MaxTextWidth + ValidateGlyphImageSize;
                    SizeF nameSize = graphics.MeasureString(paramName, paramNameFont);
                    Rectangle paramNameRect = new Rectangle(paramRect.X, paramRect.Y, (int)nameSize.Width + 1, TextHeight);
                    graphics.DrawString(paramName, paramNameFont, annotationBrush, paramNameRect);

                    //Draw param value
                    Rectangle paramValueRect = new Rectangle(paramNameRect.X + paramNameRect.Width, paramNameRect.Y,
                        paramRect.Width - paramNameRect.Width, TextHeight);
                    nameSize = graphics.MeasureString(item.Value, boldTextFont);
                    Rectangle binderIconRect = Rectangle.Empty;
                    if (item.IsBindingSet)
                    {
                        // A bound parameter reserves a 16 px slot for the binder icon. Later the
                        // slot is moved to sit right after the drawn value text.
                        binderIconRect = new Rectangle(paramValueRect.X, paramValueRect.Y, 16, TextHeight);
                    }
                    // The value is drawn whole only if the text plus the binder slot fits after
                    // the name. Otherwise the slot's width is taken off first, and the value is
                    // shortened with the omit symbol until it fits.
                    if ((int)nameSize.Width + binderIconRect.Width <= paramValueRect.Width)
                    {
                        graphics.DrawString(item.Value, boldTextFont, annotationBrush, paramValueRect);
                        binderIconRect.X = ((int)nameSize.Width + paramValueRect.X);
                    }
                    else
                    {
                        paramValueRect.Width = paramValueRect.Width - binderIconRect.Width;
                        // If no shortened form fits, or the value has one character or fewer, no
                        // value is drawn. The binder icon then stays at the start of the value
                        // area.
                        for (int i = 0; i < item.Value.Length - 1; i++)
                        {
                            string text = item.Value.Substring(0, item.Value.Length - 1 - i) + LocalizedStrings.GetString("Omit");
                            nameSize = graphics.MeasureString(text, boldTextFont);
                            if ((int)nameSize.Width <= paramValueRect.Width)
                            {
                                graphics.DrawString(text, boldTextFont, annotationBrush, paramValueRect);
                                binderIconRect.X = (paramValueRect.X + (int)nameSize.Width);
                                break;
                            }
                        }
                    }
                    
                    //Draw the icon which is glyph for binder
                    try
                    {
                        // The icon is drawn only for bound parameters, since unbound ones keep
                        // Rectangle.Empty. It is read from the embedded resource each time, and a
                        // missing resource or any exception skips it silently.
                        if (binderIconRect != Rectangle.Empty)
                        {
                            Assembly myAssembly = Assembly.GetAssembly(typeof(DefaultMapActivityDesigner));
                            string iconPath = "Autodesk.Gis.Map.Workflow.Services.Resources.Designer_bind_parameter_14x14.png";
                            using (Stream iconStream = myAssembly.GetManifestResourceStream(iconPath))
                            {
                                if (iconStream != null)
                                {
                                    using (Bitmap iconImage = new Bitmap(iconStream))
                                    {
                                        graphics.DrawImage(iconImage, binderIconRect.X, binderIconRect.Y, 
                                            binderIconRect.Width, binderIconRect.Height);
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception)
                    { }

                    paramRect.Y += TextHeight;    //next row
                }
                // The height counts every parameter, each at 13 px, with a floor of
                // MinTextAreaHeight (26).
                textRect.Height = Math.Max(displayInfos.Count * TextHeight, MinTextAreaHeight);
            }
            annotationBrush.Dispose();
            paramNameFont.Dispose();
            boldTextFont.Dispose();
            return textRect;
        }

        /// <summary>
        /// Draw title icon
        /// </summary>
        /// <param name="image"></param>
        /// <param name="graphics"></param>
        /// <param name="imageRect"></param>
        /// <returns></returns>
        private Rectangle DrawTitleImage(Image image, Graphics graphics, Rectangle imageRect)
        {
            /// Draw image 
            if (image == null)
            {
                return imageRect;
            }

            // The three points are the destination's upper-left, upper-right and lower-left
            // corners, so the image is scaled into the 16x16 icon rectangle.
            Point p1 = new Point(imageRect.Left, imageRect.Top);
            Point p2 = new Point(imageRect.Right, imageRect.Top);
            Point p3 = new Point(imageRect.Left, imageRect.Bottom);
            Point[] points = { p1, p2, p3 };
            graphics.DrawImage(image, points);
            return imageRect;
        }

        /// <summary>
        /// Draw gradient frame rectangle and return the drawing rectangle
        /// </summary>
        /// <param name="frameRect"></param>
        /// <param name="outputGraphics"></param>
        /// <returns></returns>
        private Rectangle DrawFrameRectangle(Rectangle frameRect, Graphics outputGraphics, Color startColor, Color endColor)
        {

            /// Draw gradient frame rect
            GraphicsPath path = new GraphicsPath();
            path.AddRectangle(frameRect);
            // The gradient runs vertically from the top edge to the bottom edge of the frame, with
            // startColor at the top.
            Brush brush = new LinearGradientBrush(new Point(frameRect.Left, frameRect.Top), new Point(frameRect.Left, frameRect.Bottom), startColor, endColor);
            outputGraphics.FillPath(brush, path);

            /// Draw rect border
            outputGraphics.DrawPath(Pens.Gray, path);
            brush.Dispose();
            path.Dispose();

            /// return the drawing rect path
            return frameRect;
        }

        /// <summary>
        /// Draw glyph side by side in a rect with shadow border
        /// </summary>
        /// <param name="shadowRect"></param>
        /// <param name="outputGraphics"></param>
        private Rectangle DrawGlyphRect(Rectangle shadowRect, Graphics outputGraphics, int sIntensity, ExcludeDrawSide side)
        {
            /// Draw shadow border
            int alpha = 1;
            Pen pen = new Pen(Color.FromArgb(alpha, GlyphBackgroundColor.R, GlyphBackgroundColor.G, GlyphBackgroundColor.B));
            Brush fill = new SolidBrush(pen.Color);
            pen.Width = 12f;
            for (int i = 0; i < pen.Width / 2; i++)
            {
                DrawRectanglePath(shadowRect, outputGraphics, Color.Gray);

                pen.Color = Color.FromArgb(alpha - 1, GlyphBackgroundColor.R, GlyphBackgroundColor.G, GlyphBackgroundColor.B);
                alpha = alpha + sIntensity;

                pen.Width = pen.Width - 2;
            }

            /// Draw rectangle
            fill.Dispose();
            fill = new SolidBrush(GlyphBackgroundColor);
            // The strip ends with a gray border and a solid fill in the glyph background color.
            DrawRectanglePath(shadowRect, outputGraphics, Color.Gray);
            FillRectanglePath(shadowRect, outputGraphics, GlyphBackgroundColor);
            fill.Dispose();
            pen.Dispose();

            /// Return the shadow rect path
            return shadowRect;
        }
        #endregion

        #region manipulation with graphics

        /// <summary>
        /// Draw rectangle path with special color
        /// </summary>
        /// <param name="rect"></param>
        /// <param name="outputGraphics"></param>
        /// <param name="color"></param>
        private Rectangle DrawRectanglePath(Rectangle rect, Graphics outputGraphics, Color color)
        {
            GraphicsPath path = new GraphicsPath();
            path.AddRectangle(rect);
           
            Pen pen = new Pen(color);
            outputGraphics.DrawPath(pen, path);
            pen.Dispose();
            path.Dispose();

            return rect;
        }

        /// <summary>
        /// Fill rectangle path with special color
        /// </summary>
        /// <param name="rect"></param>
        /// <param name="outputGraphics"></param>
        /// <param name="color"></param>
        private Rectangle FillRectanglePath(Rectangle rect, Graphics outputGraphics, Color color)
        {
            GraphicsPath path = new GraphicsPath();
            path.AddRectangle(rect);

            Brush brush = new SolidBrush(color);
            outputGraphics.FillPath(brush, path);
            brush.Dispose();
            path.Dispose();

            return rect;
        }
        #endregion
    }
}
