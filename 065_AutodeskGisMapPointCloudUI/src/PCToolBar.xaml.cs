using System.Windows.Controls;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    /// <summary>
    /// The tool bar of both managers; PCGenericControl looks its buttons up by name.
    /// </summary>
    public partial class PCToolBar : UserControl
    {
        public PCToolBar()
        {
            InitializeComponent();
        }
    }
}
