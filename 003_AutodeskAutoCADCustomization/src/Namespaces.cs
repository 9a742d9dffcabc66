// Namespaces files of this part import without using a type of them.
namespace Autodesk.AutoCAD.Canon.Customization { }
namespace Autodesk.AutoCAD.Altrek.Customization { }
namespace Autodesk.AutoCAD.CAD.Ribbon { }
namespace Autodesk.AutoCAD.Cui { }
namespace Autodesk.AutoCAD.Customization.Converter { }
namespace Autodesk.AutoCAD.Customization.Properties { }
namespace Autodesk.AutoCAD.ApplicationServices.Customization { }
namespace Autodesk.AutoCAD.Internal.Customization { }
namespace Autodesk.AutoCAD.Interop.Customization { }
namespace Autodesk.AutoCAD.PlottingServices { }
namespace Autodesk.AutoCAD.Windows.ToolPalette { }
namespace AcQuery { }
namespace AcCui
{
    /// <summary>The state images of the tree's check boxes (0 none, 1 unchecked, 2 checked, 3 indeterminate).</summary>
    internal static class CheckState
    {
        public const int AcCuiNone = 0;
        public const int AcCuiUnchecked = 1;
        public const int AcCuiChecked = 2;
        public const int AcCuiIndeterminate = 3;
    }
}
