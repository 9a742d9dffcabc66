namespace Autodesk.Gis.UI.EnhancedStyleEditor
{
    using Autodesk.Gis.ObjectModels.LayerDefinition;
    using Autodesk.Gis.StylePreview;
    using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
    using Autodesk.Gis.Utility;
    using Autodesk.Windows;
    using global::System;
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
    public class CompositeRuleVisual : FrameworkElement
    {
        private ShowSymbolsFor _showWhat = ShowSymbolsFor.Both;

        #region Ctor

        /// <summary>
        /// Initializes a new instance of the CompositeRuleVisual class.
        /// </summary>
        /// <param name="instance">A CompositeRuleViewModel instance used for creating the CompositeRuleVisual </param>
        /// <param name="context">The context is used for just to send to the StylePreview class</param> 
        public CompositeRuleVisual(CompositeRuleViewModel instance, IStylePreviewContext context)
        {
            this.compositeRuleViewModel = instance;

            // StylePreview requires a valid filename to operate correctly, but does not need to
            // be able to resolve any resources used by the Expression symbol preview operation
            stylePreview = new StylePreview(context, string.Empty, string.Empty, 96);
            // Built on Loaded so that Width, Height and ShowWhat set after construction apply to
            // the first drawing.
            Loaded += new RoutedEventHandler(SymbolVisual_Loaded);

            // Both model changes and explicit regen requests rebuild the preview; handlers are
            // never detached.
            this.compositeRuleViewModel.CompositeRule.ModelChanged += new EventHandler(CompositeRule_ModelChanged);
            this.compositeRuleViewModel.RegenEvent += new EventHandler(compositeRuleViewModel_RegenEvent);
            Width = 60;
            Height = 40;
        }

        private void compositeRuleViewModel_RegenEvent(object sender, EventArgs e)
        {
            UpdateVisual();
        }

        #endregion

        #region Private Fields
        private DrawingVisual symbolVisual;
        private CompositeRuleViewModel compositeRuleViewModel;
        private StylePreview stylePreview;

        [DllImport("gdi32")]
        private static extern int DeleteObject(IntPtr o);
        #endregion

        /// <summary>
        /// Simple property to allow the user to show only the text symbols in the composite rule, only the point symbols or both
        /// </summary>
        public ShowSymbolsFor ShowWhat
        {
            get { return _showWhat; }
            set { _showWhat = value; }
        }

        /// <summary>
        /// VisualChildrenCount override.  Because we're a container class, we must provide
        /// context in how many objects we contain so hittesting works correctly
        /// </summary>
        protected override int VisualChildrenCount { get { return 1; } }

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
        /// Update the UI
        /// </summary>
        private void UpdateVisual()
        {
            RemoveVisualChild(symbolVisual);
            this.RemoveLogicalChild(symbolVisual);
            symbolVisual = CreateSymbolVisual();
            AddVisualChild(symbolVisual);
            this.AddLogicalChild(symbolVisual);
            this.InvalidateVisual();
        }


        #region XAML Event Handlers
        /// <summary>
        /// Updates the symbol when your data model changes.  Since we wrap a user-created
        /// StyleDataModel instance, we have no dependency properties to bind to, so instead
        /// we just re-create the entire visual.
        /// </summary>
        private void CompositeRule_ModelChanged(object sender, EventArgs e)
        {
            // While the view model suppresses regeneration, model changes are ignored; a
            // RegenEvent is the way to force the rebuild afterwards.
            if (!compositeRuleViewModel.IsSuppressRegen)
                UpdateVisual();
        }

        /// <summary>
        /// Handler for the Loaded event of the symbol visual
        /// </summary>
        private void SymbolVisual_Loaded(object sender, RoutedEventArgs e)
        {
            UpdateVisual();
        }
        #endregion

        /// <summary>
        /// Creates a DrawingVisual object representing the symbol.  This is how we
        /// quickly create children for our SymbolVisual object.
        /// </summary>
        private DrawingVisual CreateSymbolVisual()
        {

            // Works on a clone so the point usage added below stays out of the edited rule; the
            // cast result is used unchecked.
            CompositeRule cloneCompositeRule = compositeRuleViewModel.CompositeRule.Clone() as CompositeRule;
            // Add PointUsage for SCT symbol instance.  PointUsage definition is unknown in schema
            foreach (SymbolInstance symInstance in cloneCompositeRule.CompositeSymbolization.SymbolInstances)
            {
                // Only instances flagged DrawLast, compared case-insensitively against the true
                // string, get a default point usage for the preview.
                if (string.Compare(symInstance.DrawLast, this.GetTrueString(), true) == 0
                    && symInstance.SimpleSymbolDefinition != null && symInstance.SimpleSymbolDefinition.PointUsage == null)
                    DefaultSymbolizations.AddPointUsage(symInstance.SimpleSymbolDefinition);
            }

            MW.DrawingVisual dv = new MW.DrawingVisual();

            System.Drawing.Bitmap bitmap = stylePreview.CreateBitmap(cloneCompositeRule, (int)this.Width, (int)this.Height, System.Drawing.Color.White, ShowWhat);

            // create ImageSource utilizing bitmap
            IntPtr hBitmap = bitmap.GetHbitmap();
            BitmapSource bitmapSource = Imaging.CreateBitmapSourceFromHBitmap(hBitmap, IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions());
            DeleteObject(hBitmap);
            bitmap.Dispose();

            MW.DrawingContext context = dv.RenderOpen();
            try
            {
                Point ul = new Point(Margin.Left, Margin.Top);
                // The height uses the element Height, not the bitmap height, so the image is
                // stretched or squeezed to fill Height less the bottom margin.
                Point lr = new Point(ul.X + bitmapSource.Width, ul.Y + Height - Margin.Bottom);

                context.DrawImage(bitmapSource, new System.Windows.Rect(ul, lr));
            }
            finally
            {
                ((System.IDisposable)context).Dispose();
            }
            return dv;
        }
    }
}
