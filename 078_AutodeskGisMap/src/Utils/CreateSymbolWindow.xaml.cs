using System;
using System.Windows;
using Microsoft.Win32;

namespace Autodesk.Gis.Map.Utils
{
    public partial class CreateSymbolWindow : Window
    {
        /// <summary>
        /// Identifies the DrawingFileName dependency property.
        /// </summary>
        public static readonly DependencyProperty DrawingFileNameProperty =
                DependencyProperty.Register("DrawingFileName", typeof(string), typeof(CreateSymbolWindow),
                new UIPropertyMetadata(string.Empty));

        /// <summary>
        /// Identifies the LayerFileName dependency property.
        /// </summary>
        public static readonly DependencyProperty LayerFileNameProperty =
                DependencyProperty.Register("LayerFileName", typeof(string), typeof(CreateSymbolWindow),
                new UIPropertyMetadata(string.Empty));

        /// <summary>
        /// Identifies the ImageFileName dependency property.
        /// </summary>
        public static readonly DependencyProperty ImageFileNameProperty =
                DependencyProperty.Register("ImageFileName", typeof(string), typeof(CreateSymbolWindow),
                new UIPropertyMetadata(string.Empty));

        /// <summary>
        /// Identifies the SymbolFileName dependency property.
        /// </summary>
        public static readonly DependencyProperty SymbolFileNameProperty =
                DependencyProperty.Register("SymbolFileName", typeof(string), typeof(CreateSymbolWindow),
                new UIPropertyMetadata(string.Empty));


        /// <summary>
        /// Gets or sets the DrawingFileName property. This dependency property 
        /// indicates the file name of the Drawing File (*.dwg).
        /// </summary>
        public string DrawingFileName
        {
            get { return (string)GetValue(DrawingFileNameProperty); }
            set { SetValue(DrawingFileNameProperty, value); }
        }

        /// <summary>
        /// Gets or sets the LayerFileName property. This dependency property 
        /// indicates the file name of the Layer File (*.layer).
        /// </summary>
        public string LayerFileName
        {
            get { return (string)GetValue(LayerFileNameProperty); }
            set { SetValue(LayerFileNameProperty, value); }
        }

        /// <summary>
        /// Gets or sets the ImageFileName property. This dependency property 
        /// indicates the file name of the Image File (*.png).
        /// </summary>
        public string ImageFileName
        {
            get { return (string)GetValue(ImageFileNameProperty); }
            set { SetValue(ImageFileNameProperty, value); }
        }

        /// <summary>
        /// Gets or sets the SymbolFileName property. This dependency property 
        /// indicates the file name of the Symbol Definition File (*.xml).
        /// </summary>
        public string SymbolFileName
        {
            get { return (string)GetValue(SymbolFileNameProperty); }
            set { SetValue(SymbolFileNameProperty, value); }
        }

        public CreateSymbolWindow()
        {
            InitializeComponent();
        }
 
        /// <summary>
        /// Picking an image also overwrites the symbol file name, so a symbol path chosen earlier
        /// is replaced.
        /// </summary>
        private void imageFileButton_Click(object sender, RoutedEventArgs e)
        {
            OpenFileDialog openFileDialog = new OpenFileDialog();
            openFileDialog.AddExtension = false;
            openFileDialog.CheckFileExists = true;
            openFileDialog.Filter = "PNG (*.png)|*.png";
            openFileDialog.DefaultExt = "png";
            // ShowDialog returns a nullable bool; Value is false when the dialog is cancelled, so
            // both file names keep their current values.
            if (openFileDialog.ShowDialog().Value)
            {
                ImageFileName = openFileDialog.FileName;

                System.IO.FileInfo f = new System.IO.FileInfo(ImageFileName);
                // Drops the last four characters, assuming a three-letter extension with its dot,
                // so "tree.png" gives "tree" and the suggested symbol file becomes "tree.xml" in
                // the same folder.
                string filename = f.Name.Substring(0, f.Name.Length - 4);

                SymbolFileName = f.Directory + "\\" + filename + ".xml";
            }
        }

        private void symbolFileButton_Click(object sender, RoutedEventArgs e)
        {
            SaveFileDialog saveFileDialog = new SaveFileDialog();
            saveFileDialog.AddExtension = true;
            saveFileDialog.Filter = "XML (*.xml)|*.xml";
            saveFileDialog.DefaultExt = "xml";
            if (saveFileDialog.ShowDialog().Value)
            {
                SymbolFileName = saveFileDialog.FileName;
            }
        }

        /// <summary>
        /// Picking a drawing also overwrites the layer file name, so a layer path chosen earlier is
        /// replaced.
        /// </summary>
        private void drawingFileButton_Click(object sender, RoutedEventArgs e)
        {
            OpenFileDialog openFileDialog = new OpenFileDialog();
            openFileDialog.AddExtension = false;
            openFileDialog.CheckFileExists = true;
            openFileDialog.Filter = "DWG (*.dwg)|*.dwg";
            openFileDialog.DefaultExt = "dwg";
            if (openFileDialog.ShowDialog().Value)
            {
                this.DrawingFileName = openFileDialog.FileName;

                System.IO.FileInfo f = new System.IO.FileInfo(DrawingFileName);
                // Same four-character cut as for images: "site.dwg" gives "site", so the suggested
                // layer file is "site.Layer" beside the drawing.
                string filename = f.Name.Substring(0, f.Name.Length - 4);

                this.LayerFileName = f.Directory + "\\" + filename + ".Layer";
            }
        }

        private void ConvertImageButton_Click(object sender, RoutedEventArgs e)
        {
            // Any failure here (missing image, bad path, empty name) is shown as its message, like
            // the block conversion below, so the success message only shows when Convert returns
            // normally.
            try
            {
                ImageConverter.Convert(ImageFileName, SymbolFileName);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
                return;
            }
            MessageBox.Show("Symbol definition file successfully created!");
        }

        private void layerFileButton_Click(object sender, RoutedEventArgs e)
        {
            SaveFileDialog saveFileDialog = new SaveFileDialog();
            saveFileDialog.AddExtension = true;
            saveFileDialog.Filter = "Layer (*.layer)|*.layer";
            saveFileDialog.DefaultExt = "layer";
            if (saveFileDialog.ShowDialog().Value)
            {
                LayerFileName = saveFileDialog.FileName;
            }
        }

        /// <summary>
        /// Both file names are passed as typed or picked; an empty name reaches BlockConverter, and
        /// any exception it throws is shown as its message instead of the success text.
        /// </summary>
        private void CreateSymbolLibraryButton_Click(object sender, RoutedEventArgs e)
        {
            //Import Blocks from a Drawing File
            try
            {
                BlockConverter converter = new BlockConverter();
                converter.Convert(DrawingFileName, LayerFileName);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
                return;
            }

            MessageBox.Show("Block conversion was successful!");
        }
    }
}
