// Stand-in for the CAD program's slider control (Autodesk.Windows.SliderControl of AdWindows):
// a WPF slider.
using System.Windows.Controls;

namespace Autodesk.Windows
{
    public class SliderControl : Slider
    {
    }
}
