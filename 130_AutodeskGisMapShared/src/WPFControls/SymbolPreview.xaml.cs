using System;
using System.Windows;
using System.Windows.Controls;
using System.Runtime.InteropServices;
using Autodesk.Gis.StylePreview;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using System.Windows.Media.Imaging;
using System.Windows.Interop;
using System.Windows.Media;
using AcMapExpressionUI;
using Autodesk.Gis.UI.StyleEditor;
 
namespace Autodesk.Gis.Map.Shared.WPFControls
{
    /// <summary>
    /// Interaction logic for SymbolPreview.xaml
    /// </summary>
    public partial class SymbolPreview : UserControl
    {
        #region Events

        public event EventHandler SymbolPreviewChanged;
        #endregion Events

        public SymbolPreview()
        {
            InitializeComponent();

           AcMapEvaluatorContextImp AcMapEvaluatorContext = new AcMapEvaluatorContextImp();
           // This sets a static creator, so each new instance replaces it for every other user of
           // StyleEditor.
           Autodesk.Spatial.Studio.UI.StyleEditor.StyleEditor.ContextCreator = 
               new Autodesk.Spatial.Studio.UI.StyleEditor.StyleEditorContextCreator(AcMapEvaluatorContext, AcMapEvaluatorContext);

            IStyleEditorContext context = Autodesk.Spatial.Studio.UI.StyleEditor.StyleEditor.ContextCreator.GetNewContext(true);

            _preview = new Autodesk.Gis.StylePreview.StylePreview(
                context.StylePreviewContext,
                Autodesk.Spatial.Studio.UI.StyleEditor.LocalizedStringsS.GetString("StylePreview.NoneText"),
                Autodesk.Spatial.Studio.UI.StyleEditor.LocalizedStringsS.GetString("StylePreview.ExpressionText"),
                96
                );
            SizeChanged += new SizeChangedEventHandler(SymbolPreview_SizeChanged);
            
        }

        private void SymbolPreview_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            CreatePreview();
        }

        private void CreatePreview()
        {
            // When nothing has been assigned, the preview shows a default circle mark. _firstLoad
            // then marks that the next Object assignment is the first real one.
            if (_mdfObject == null)
            {
                MarkSymbol mSymbol = Autodesk.Spatial.Studio.UI.StyleEditor.StyleUIUtil.CreateDefaultMarkSymbol(Shape.Circle);

                // The computed color string is not applied to the symbol.
                string red = Autodesk.Spatial.Studio.UI.Conversion.ColorToString(System.Drawing.Color.Red);

                PointRule rule = new PointRule();
                rule.PointSymbolization2D = new PointSymbolization2D();
                rule.PointSymbolization2D.Symbol = mSymbol;

                _mdfObject = rule;
                _firstLoad = true;
            }
            else
            {
                _firstLoad = false;
            }

            // A size of zero, before layout or when collapsed, is passed through as it is.
            System.Drawing.Bitmap bmp = _preview.CreateBitmap(
                _mdfObject as Rule,
                (int)ActualWidth,
                (int)ActualHeight,
                System.Drawing.Color.White,
                _showSymbols);

            // GetHbitmap makes a GDI handle that WPF copies. It must be deleted right away or each
            // resize leaks a handle. The Bitmap itself is disposed once the copy is made.
            IntPtr hbmp = bmp.GetHbitmap();
            BitmapSource source = Imaging.CreateBitmapSourceFromHBitmap(hbmp, IntPtr.Zero, System.Windows.Int32Rect.Empty,
                                                                            BitmapSizeOptions.FromEmptyOptions());
            DeleteObject(hbmp);
            bmp.Dispose();
            symbolImage.Source = source;
        }


        #region Dependency Properties

        #region Object

        public Autodesk.Gis.ObjectModels.LayerDefinition.LayerDefinitionObject Object
        {
            get { return _mdfObject; }
            set
            {
                if (_mdfObject != value)
                {
                    _mdfObject = value;
                    // CreatePreview clears _firstLoad when the object is not null, so the state
                    // before rendering is kept for this check. Setting null renders the default symbol and
                    // suppresses the event.
                    bool wasFirstLoad = _firstLoad;
                    CreatePreview();

                    EventArgs e = new EventArgs();
                    // The first time Object is assigned (after the output window is created the first time)
                    // OnSymbolPreviewChanged is called as part of performing the "JumpTo" functionality.
                    // This results in unwanted changes in the UI before it is optimally organized and can set the correct section
                    // so defer the call until after initialization completes.
                    if (!wasFirstLoad && !_firstLoad)
                    {
                        OnSymbolPreviewChanged(e);
                    }
                }
            }
        }

        #endregion Object

        #region ScaleToFit

        public bool ScaleToFit
        {
            get { return _scaleToFit; }
            set
            {
                _scaleToFit = value;
                if (_preview != null)
                {
                    _preview.ScaleToFit(value);
                }
            }
        }
        #endregion ScaleToFit
        #endregion Public Interface

        #region Protected Interface

        protected virtual void OnSymbolPreviewChanged(EventArgs e)
        {
            // Raise the event in the normal manner...
            if (SymbolPreviewChanged != null)
            {
                SymbolPreviewChanged(this, e);
            }
        }

        #endregion Protected Interface

        private LayerDefinitionObject _mdfObject = null;
        private Autodesk.Gis.StylePreview.StylePreview _preview;
        private ShowSymbolsFor _showSymbols;
        private bool _scaleToFit = false;
        private bool _firstLoad = true;

        /// <summary>
        /// Deletes a GDI object such as a bitmap handle.
        /// </summary>
        [DllImport("gdi32", CharSet=CharSet.Auto)]
        private static extern int DeleteObject(IntPtr o);

    }
}
