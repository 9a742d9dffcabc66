namespace Autodesk.Gis.GeoSpatialPlatform.UI
{
	/// <summary>
	/// One attribute in a join grid's drop-down: the text shown, the attribute name it stands for
	/// (Tag) and whether it is an identity (key) attribute, which is drawn with the key image.
	/// </summary>
	public class ComboBoxAttributeItem
	{
		private string text;
		private string tag;
		private bool isPrimary;

		public ComboBoxAttributeItem(string text, string tag, bool isPrimary)
		{
			this.text = text;
			this.tag = tag;
			this.isPrimary = isPrimary;
		}

		public string Tag
		{
			get { return tag; }
		}

		public bool IsPrimary
		{
			get { return isPrimary; }
		}

		public override string ToString()
		{
			return text;
		}
	}
}
