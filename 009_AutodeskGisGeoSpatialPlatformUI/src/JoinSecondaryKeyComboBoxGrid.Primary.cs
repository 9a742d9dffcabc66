using OSGeo.FDO.Schema;

namespace Autodesk.Gis.GeoSpatialPlatform.UI
{
	public partial class JoinSecondaryKeyComboBoxGrid
	{
		/// <summary>
		/// Fills row i's primary list: an empty entry, then the data attributes of every primary
		/// class not yet chosen in an earlier row. With more than one primary class an entry shows
		/// "class|attribute" and stands for "class.attribute"; identity attributes get the key image.
		/// </summary>
		protected void PopulatePrimaryComboBox(int i)
		{
			if (null == primaryClasses)
				return;

			ComboBoxGridRow row = GetRow(i);
			row.ComboBoxPrimary.Items.Clear();
			row.ComboBoxPrimary.Items.Add(new ComboBoxAttributeItem(string.Empty, string.Empty, false));

			bool qualify = primaryClasses.Count > 1;
			foreach (string key in primaryClasses.Keys)
			{
				ClassDefinition fdoClass = primaryClasses[key];
				foreach (PropertyDefinition attribute in fdoClass.Properties)
				{
					if (attribute.PropertyType != PropertyType.PropertyType_DataProperty)
						continue;
					string tag = qualify ? key + "." + attribute.Name : attribute.Name;
					bool alreadySelected = false;
					for (int k = 0; k < i; k++)
					{
						ComboBoxAttributeItem prev = GetRow(k).ComboBoxPrimary.SelectedItem as ComboBoxAttributeItem;
						if (null != prev && prev.Tag == tag)
						{
							alreadySelected = true;
							break;
						}
					}
					if (alreadySelected)
						continue;
					bool isIdentity = null != FindProperty(fdoClass.IdentityProperties, attribute.Name);
					string text = qualify ? key + "|" + attribute.Name : attribute.Name;
					row.ComboBoxPrimary.Items.Add(new ComboBoxAttributeItem(text, tag, isIdentity));
				}
			}

			row.ResizeComboBoxDrowDownWidthBasedOnContentLength(
				row.ComboBoxPrimary,
				new ComboBoxItemWidthComputer(MyComboBoxItemWidthComputer));
			row.ComboBoxPrimary.MaxDropDownItems = 16;
		}
	}
}
