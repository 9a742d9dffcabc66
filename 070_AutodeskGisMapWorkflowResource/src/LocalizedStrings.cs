/*
 * Exposes one shared ResourceManager over this assembly's Properties.Resources table, built once
 * when the type loads, and GetString looks an id up through it.
 */
using System.Resources;
using System.Reflection;
namespace Autodesk.Gis.Map.Workflow.Resource
{
	public class LocalizedStrings
	{
		private static ResourceManager rm = new ResourceManager("Autodesk.Gis.Map.Workflow.Resource.Properties.Resources", typeof(LocalizedStrings).Assembly);
		private LocalizedStrings()
		{
		}
		public static ResourceManager ResourceManager
		{
			get
			{
				return LocalizedStrings.rm;
			}
		}
		public static string GetString(string id)
		{
			return LocalizedStrings.rm.GetString(id);
		}
	}
}
