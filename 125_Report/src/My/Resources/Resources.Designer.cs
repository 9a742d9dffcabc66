using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Resources;

namespace Report.My.Resources
{
	[System.Diagnostics.DebuggerNonUserCode]
	[System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
	[Microsoft.VisualBasic.CompilerServices.StandardModule]
	[Microsoft.VisualBasic.HideModuleName]
	internal sealed class Resources
	{
		private static ResourceManager resourceMan;
		private static CultureInfo resourceCulture;

		[EditorBrowsable(EditorBrowsableState.Advanced)]
		internal static ResourceManager ResourceManager {
			get {
				if (object.ReferenceEquals(resourceMan, null)) {
					ResourceManager temp = new ResourceManager("Report.Resources", typeof(Resources).Assembly);
					resourceMan = temp;
				}
				return resourceMan;
			}
		}

		[EditorBrowsable(EditorBrowsableState.Advanced)]
		internal static CultureInfo Culture {
			get { return resourceCulture; }
			set { resourceCulture = value; }
		}

		internal static Bitmap AddButton {
			get {
				object obj = ResourceManager.GetObject("AddButton", resourceCulture);
				return (Bitmap)obj;
			}
		}

		internal static Bitmap ChkAll {
			get {
				object obj = ResourceManager.GetObject("ChkAll", resourceCulture);
				return (Bitmap)obj;
			}
		}

		internal static Bitmap Delete {
			get {
				object obj = ResourceManager.GetObject("Delete", resourceCulture);
				return (Bitmap)obj;
			}
		}

		internal static Bitmap FileSelectionBmp {
			get {
				object obj = ResourceManager.GetObject("FileSelectionBmp", resourceCulture);
				return (Bitmap)obj;
			}
		}

		internal static Bitmap PickEntityBmp {
			get {
				object obj = ResourceManager.GetObject("PickEntityBmp", resourceCulture);
				return (Bitmap)obj;
			}
		}

		internal static Bitmap UnchkAll {
			get {
				object obj = ResourceManager.GetObject("UnchkAll", resourceCulture);
				return (Bitmap)obj;
			}
		}
	}
}
