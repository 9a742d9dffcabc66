namespace Autodesk.Gis.UI.EnhancedStyleEditor
{
    using Autodesk.Gis.ObjectModels.LayerDefinition;
    using Autodesk.Gis.ObjectModels.SymbolDefinition;
    using Autodesk.Gis.StylePreview;
    using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
    using Autodesk.Gis.Utility;
    using Autodesk.Windows;
    using global::System;
    using global::System.Globalization;
    using global::System.Runtime.InteropServices;
    using global::System.Windows;
    using global::System.Windows.Interop;
    using global::System.Windows.Media;
    using global::System.Windows.Media.Imaging;
    using MW = global::System.Windows.Media;

    /// <summary>
    /// A lightweight class to draw a symbol.  DrawingVisuals are light weight
    /// drawing class that draw the symbol image when executed.
    /// </summary>
    public class SymbolVisual : FrameworkElement
    {
        /// <summary>
        /// Represents having the symbol highlighted
        /// </summary>
        public static readonly DependencyProperty IsSymbolSelectedProperty =
            DependencyProperty.Register("IsSymbolSelected", typeof(bool), typeof(SymbolVisual), new PropertyMetadata(false, new PropertyChangedCallback(IsSymbolSelectedPropertyChanged)));

        #region Ctor

        /// <summary>
        /// Initializes a new instance of the SymbolVisual class.
        /// </summary>
        /// <param name="instance">A symbol instance used for creating the symbol visual </param>
        /// <param name="context">The context is used for just to send to the StylePreview class</param> 
        public SymbolVisual(SymbolInstanceViewModel instance, IStylePreviewContext context)
        {
            // The view model is required; its Instance is dereferenced a few lines below, so a
            // null argument throws here.
            this.symbolInstance = instance;

            // StylePreview requires a valid filename to operate correctly, but does not need to
            // be able to resolve any resources used by the Expression symbol preview operation
            stylePreview = new StylePreview(context, string.Empty, string.Empty, 96);
            // The first visual is built on Loaded rather than here, so Width, Height, Margin and
            // the other flags set after construction are in effect for the first drawing.
            this.Loaded += new RoutedEventHandler(this.SymbolVisual_Loaded);

            // Subscriptions are never removed, so the model and view model keep this element alive
            // as long as they live.
            this.symbolInstance.Instance.ModelChanged += new EventHandler(this.OnSymbolUpdated);
            symbolInstance.UpdateViewEvent += new EventHandler(SymbolInstanceViewModel_UpdateViewEvent);

            // Default size in device-independent units; when text is drawn, Width grows once by
            // the label width (see CreateSymbolVisual).
            this.Width = 60;
            this.Height = 50;
            this.IsDrawText = true;
        }
       
        private void SymbolInstanceViewModel_UpdateViewEvent(object sender, EventArgs e)
        {
            UpdateVisual();
        }

        #endregion
        
        #region Private Fields

        /// <summary>
        /// Set once the label width has been added to Width; from then on the bitmap keeps the
        /// pre-text width held in _stylePreviewWidth, so repeated redraws do not widen the image.
        /// </summary>
        private bool _hasTextWidthAdded = false;
        private bool _scaleToFit = false;
        private double _stylePreviewWidth = 0.0;
        private bool _isStyleSymbolPreview;
        private DrawingVisual symbolVisual;
        private SymbolInstanceViewModel symbolInstance;
        private StylePreview stylePreview;

        [DllImport("gdi32")]
        private static extern int DeleteObject(IntPtr o);
        #endregion

        /// <summary>
        /// Indicates whether this is the previw for a StyeEditor symbol
        /// </summary>
        public bool IsStyleSymbolPreview
        {
            get { return _isStyleSymbolPreview; }
            set { _isStyleSymbolPreview = value; }
        }

        /// <summary>
        /// Callback function for the IsSymbolSelected dependency property.  Recreates
        /// the visual
        /// </summary>
        private static void IsSymbolSelectedPropertyChanged(object sender, DependencyPropertyChangedEventArgs args)
        {
            SymbolVisual symbolVisualControl = sender as SymbolVisual;
            if (null != symbolVisualControl)
            {
                symbolVisualControl.UpdateVisual();
            }
        }

        /// <summary>
        /// DependencyProperty to represent having the symbol highlighted
        /// </summary>
        public bool IsSymbolSelected
        {
            get { return (bool)GetValue(IsSymbolSelectedProperty); }
            set { SetValue(IsSymbolSelectedProperty, value); }
        }

        /// <summary>
        /// Gets or sets whether to draw text.
        /// </summary>
        public bool IsDrawText { get; set; }

        /// <summary>
        /// Gets or sets a value to indicate whether to scale symbol to fit.
        /// </summary>
        public bool ScaleToFit
        {
            get { return _scaleToFit; }
            set { _scaleToFit = value; }
        }

        /// <summary>
        /// VisualChildrenCount override.  Because we're a container class, we must provide
        /// context in how many objects we contain so hittesting works correctly
        /// </summary>
        protected override int VisualChildrenCount
        {
            // Always one child, but symbolVisual is null until Loaded fires, so GetVisualChild can
            // return null before then.
            get { return 1; }
        }

        /// <summary>
        /// GetVisualChild override because we're a container class
        /// </summary>
        protected override Visual GetVisualChild(int index)
        {
            if (index < 0 || index >= 1)
            {
                throw new IndexOutOfRangeException("index");
            }

            return symbolVisual;
        }

        /// <summary>
        /// Gets the SymbolInstance associated with this visual.  Used to synchronize
        /// the visuals in our Canvas parent with the data objects in our ParentContainer
        /// </summary>
        public SymbolInstance SymbolInstance
        {
            get
            {
                return this.symbolInstance.Instance;
            }
        }
        
        #region XAML Event Handlers

        /// <summary>
        /// Handler for the Loaded event of the symbol visual
        /// </summary>
        private void SymbolVisual_Loaded(object sender, RoutedEventArgs e)
        {
            this.UpdateVisual();
        }

        #endregion

        #region VisualChild Management

        /// <summary>
        /// Updates the visual recreation and tells the FrameworkElement to re-render it
        /// </summary>
        private void UpdateVisual()
        {
            // The old visual must be detached before the replacement is attached; removing a null
            // child before the first Loaded is passed to the framework as is.
            RemoveVisualChild(symbolVisual);
            RemoveLogicalChild(symbolVisual);
            symbolVisual = CreateSymbolVisual();
            AddVisualChild(symbolVisual);
            AddLogicalChild(symbolVisual);

            // Forces a re-render because the child was swapped without any dependency property
            // changing.
            this.InvalidateVisual();
        }

        /// <summary>
        /// Updates the symbol when your data model changes.  Since we wrap a user-created
        /// StyleDataModel instance, we have no dependency properties to bind to, so instead
        /// we just re-create the entire visual.  <p>LayerEditor:</p> This is where you
        /// could get fancy and use Dependency Properties to update only the changed aspect
        /// of your SymbolVisual, but for our sample the minor performance hit is acceptable.
        /// </summary>
        private void OnSymbolUpdated(object sender, EventArgs args)
        {
            // Regeneration is skipped while the view model or its composite rule suppresses
            // updates, so batch edits do not redraw the preview for every change.
            if (!symbolInstance.GetIsSuppressUpdateView())
            {
                if (symbolInstance.CompositeRuleViewModel == null || !symbolInstance.CompositeRuleViewModel.IsSuppressRegen)
                {
                    UpdateVisual();
                }
            }
        }

        /// <summary>
        /// Creates a DrawingVisual object representing the symbol.  This is how we
        /// quickly create children for our SymbolVisual object.
        /// </summary>
        private DrawingVisual CreateSymbolVisual()
        {

            // The preview works on a clone so that the point usage added below never reaches the
            // edited model; the cast result is used unchecked, so Clone must return a
            // SymbolInstance.
            SymbolInstance cloneSymbolInstance = symbolInstance.Instance.Clone() as SymbolInstance;
            // For sub-symbol and graphics view models the definition shown lives on the view model
            // rather than on the instance, so it is cloned in too.
            if (symbolInstance is SubSymbolInstanceViewModel || symbolInstance is SymbolGraphicsViewModel)
                cloneSymbolInstance.SimpleSymbolDefinition = symbolInstance.SimpleSymbolDefinition.Clone() as SimpleSymbolDefinition;

            // Add PointUsage, PointUsage definition is unknown in schema
            if (symbolInstance.IsLabel)
            {
                if (cloneSymbolInstance.SimpleSymbolDefinition != null && cloneSymbolInstance.SimpleSymbolDefinition.PointUsage == null)
                    DefaultSymbolizations.AddPointUsage(cloneSymbolInstance.SimpleSymbolDefinition);
            }
            // Point rules and labels need a point usage on every simple symbol of a compound
            // definition, or the preview has no placement to draw with.
            if ((symbolInstance.CompositeRuleViewModel != null && symbolInstance.CompositeRuleViewModel.IsPointRule) || symbolInstance.IsLabel)
            {
                if (symbolInstance.SubSymbolDefinitions.Count > 0 && cloneSymbolInstance.CompoundSymbolDefinition != null
                    && cloneSymbolInstance.CompoundSymbolDefinition.SimpleSymbols != null && cloneSymbolInstance.CompoundSymbolDefinition.SimpleSymbols.Count > 0)
                {
                    foreach (SimpleSymbol simpleSymbol in cloneSymbolInstance.CompoundSymbolDefinition.SimpleSymbols)
                    {
                        if (simpleSymbol.SimpleSymbolDefinition != null && simpleSymbol.SimpleSymbolDefinition.PointUsage == null)
                            DefaultSymbolizations.AddPointUsage(simpleSymbol.SimpleSymbolDefinition);
                    }
                }
            }

            string toolTip = symbolInstance.SymbolDefinitionViewModel.Name;


            MW.DrawingVisual dv = new MW.DrawingVisual();

            double width = this.Width;
            double height = this.Height;
            // After text has widened the element, the bitmap keeps the original symbol width, e.g.
            // 60 instead of 60 plus the text width.
            if (_hasTextWidthAdded) width = _stylePreviewWidth;
            double deltaW = 0, deltaH = 0;
            if (IsStyleSymbolPreview)
            {
                deltaW = 16;
                deltaH = 6;
                // Style symbol previews leave a 16 by 6 border on each side for the frame; with
                // the default 60 by 50 the bitmap is 28 by 38.
                width = width - deltaW - deltaW;
                height = height - deltaH - deltaH;
            }

            if (ScaleToFit)
            {
                // Only ever switched on; clearing ScaleToFit later does not reset the preview
                // object.
                stylePreview.ScaleToFit(ScaleToFit);
            }
             
            // Highlight select symbol
            Color colorHighlight = SystemColors.HighlightColor;
            System.Drawing.Color drawingHighlightColor = System.Drawing.Color.FromArgb(colorHighlight.A,
                colorHighlight.R, colorHighlight.G, colorHighlight.B);

            System.Drawing.Color drawingBackgroundColor = System.Drawing.Color.White;

            System.Drawing.Color drawingColor = drawingBackgroundColor;
            if (IsSymbolSelected)
            {
                drawingColor = drawingHighlightColor;
            }

            // generate bitmap
            System.Drawing.Bitmap bitmap = stylePreview.CreateBitmap(cloneSymbolInstance, (int)width, (int)height, drawingColor);

            // create ImageSource utilizing bitmap
            IntPtr hBitmap = bitmap.GetHbitmap();
            BitmapSource bitmapSource = Imaging.CreateBitmapSourceFromHBitmap(hBitmap, IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions());
            
            DeleteObject(hBitmap);
            bitmap.Dispose();

            MW.DrawingContext context = dv.RenderOpen();
            try
            {
                if (IsStyleSymbolPreview)
                {
                    if (IsSymbolSelected)
                    {
                        context.DrawRectangle(SystemColors.HighlightBrush, new MW.Pen(SystemColors.ControlLightBrush, 1), new Rect(new Point(0, 0), new Point(Width - 1, Height - 1)));
                    }
                    else
                    {
                        context.DrawRectangle(MW.Brushes.White, new MW.Pen(MW.Brushes.Black, 1), new Rect(new Point(0, 0), new Point(Width - 1, Height - 1)));
                    }
                }

                // create FormattedText for potiental use with IsDrawText is true
                MW.FormattedText ft = new MW.FormattedText(toolTip, CultureInfo.CurrentUICulture,
                    System.Windows.FlowDirection.LeftToRight, new MW.Typeface("Arial"), 10, MW.Brushes.Black);

                Point ul = new Point(Margin.Left + deltaW, Margin.Top + deltaH);
                // The image ends at the bitmap size less the bottom margin, so a bottom margin
                // shrinks the drawn image rather than moving it.
                Point lr = new Point(ul.X + bitmapSource.Width, ul.Y + bitmapSource.Height - Margin.Bottom);

                context.DrawImage(bitmapSource, new System.Windows.Rect(ul, lr));

                if (IsDrawText)
                {
                    context.DrawText(ft, new Point(lr.X + 4, ul.Y + 2));
                    // The first drawing with text widens the element by the text width plus 5,
                    // leaving 4 units of gap before the label and 1 after it.
                    if (!_hasTextWidthAdded)
                    {
                        _hasTextWidthAdded = true;
                        _stylePreviewWidth = Width;
                        Width = Width + ft.Width + 5;
                    }
                    this.HorizontalAlignment = System.Windows.HorizontalAlignment.Left ;
                }
                else
                {
                    if (symbolInstance is SubSymbolInstanceViewModel || symbolInstance is SymbolGraphicsViewModel || symbolInstance.IsLabel)
                    {

                    }
                    else
                    {
                        // Area and polygon border previews get a small 10 by 6 marker to the right
                        // of the image, filled gray for areas and outline only for border lines.
                        if (symbolInstance.IsAreaSymbol || symbolInstance.IsPolygonBorderLine)
                        {
                            Point ul1 = new Point(lr.X + 3, Margin.Top + 3);
                            Point lr1 = new Point(ul1.X + 10, ul1.Y + 6);
                            Brush br = null;
                            if (!symbolInstance.IsPolygonBorderLine)
                                br = MW.Brushes.Gray;
                            context.DrawRectangle(br, new MW.Pen(MW.Brushes.Gray, 1), new Rect(ul1, lr1));
                        }
                    }
                }
            }
            finally
            {
                ((System.IDisposable)context).Dispose();
            }
            
            return dv;
        }
        #endregion
    }
}
