/*
 * Defines attributes for classes and properties whose stored text is a resource key, not the text
 * shown. Each attribute keeps a host Type, which defaults to the generated Properties.Resources
 * class. On every read, it builds a ResourceManager from that type's full name and assembly and
 * looks the key up. Passing null as the host type turns lookup off, so the key itself is returned.
 * The description, display-name and category attributes repeat this same pattern, and
 * LocalizedDisplayNameAttribute only forwards to the display-name one.
 */
using System;
using System.Text;
using System.ComponentModel;
using System.Resources;
using System.Reflection;
namespace Autodesk.Gis.Map.Workflow.Resource
{
	[AttributeUsage(AttributeTargets.Class | AttributeTargets.Property, AllowMultiple = false)]
	public class MapWorkflowDescriptionAttribute : DescriptionAttribute
	{
		/// <summary>
		/// The type's full name is the resource base name and its assembly holds the resources;
		/// null means no lookup.
		/// </summary>
		private Type _type;
		public MapWorkflowDescriptionAttribute(string description) : base(description)
		{
			this._type = typeof(Autodesk.Gis.Map.Workflow.Resource.Properties.Resources);
		}
		/// <summary>
		/// Lets resources live in another assembly, because the given type's full name and assembly
		/// pick the table.
		/// </summary>
		public MapWorkflowDescriptionAttribute(string description, Type resourceManagerHostType) : base(description)
		{
			this._type = resourceManagerHostType;
		}
		public override string Description
		{
			get
			{
				string text = base.Description;
				if (this._type != null)
				{
					// A new ResourceManager is built on every read. If the key is missing from the
					// table, GetString returns null, so Description yields null rather than the
					// key.
					ResourceManager resourceManager = new ResourceManager(this._type.ToString(), this._type.Assembly);
					if (resourceManager != null)
					{
						text = resourceManager.GetString(base.Description);
					}
				}
				return text;
			}
		}
	}
	[AttributeUsage(AttributeTargets.Class | AttributeTargets.Property, AllowMultiple = false)]
	public class MapWorkflowDisplayNameAttribute : DisplayNameAttribute
	{
		private Type _type;
		public MapWorkflowDisplayNameAttribute(string id) : base(id)
		{
			this._type = typeof(Autodesk.Gis.Map.Workflow.Resource.Properties.Resources);
		}
		public MapWorkflowDisplayNameAttribute(string id, Type resourceManagerHostType) : base(id)
		{
			this._type = resourceManagerHostType;
		}
		public override string DisplayName
		{
			get
			{
				string text = base.DisplayNameValue;
				if (this._type != null)
				{
					ResourceManager resourceManager = new ResourceManager(this._type.ToString(), this._type.Assembly);
					if (resourceManager != null)
					{
						text = resourceManager.GetString(base.DisplayNameValue);
					}
				}
				return text;
			}
		}
	}
	/// <summary>
	/// Uses the same lookup as MapWorkflowDisplayNameAttribute, but may only be placed on
	/// properties.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
	public class MapWorkflowOutputDisplayNameAttribute : DisplayNameAttribute
	{
		private Type _type;
		public MapWorkflowOutputDisplayNameAttribute(string id) : base(id)
		{
			this._type = typeof(Autodesk.Gis.Map.Workflow.Resource.Properties.Resources);
		}
		public MapWorkflowOutputDisplayNameAttribute(string id, Type resourceManagerHostType) : base(id)
		{
			this._type = resourceManagerHostType;
		}
		public override string DisplayName
		{
			get
			{
				string text = base.DisplayNameValue;
				if (this._type != null)
				{
					ResourceManager resourceManager = new ResourceManager(this._type.ToString(), this._type.Assembly);
					if (resourceManager != null)
					{
						text = resourceManager.GetString(base.DisplayNameValue);
					}
				}
				return text;
			}
		}
	}
	[AttributeUsage(AttributeTargets.Class | AttributeTargets.Property, AllowMultiple = false)]
	public class MapCategoryAttribute : CategoryAttribute
	{
		private Type _type;
		public MapCategoryAttribute(string category) : base(category)
		{
			this._type = typeof(Autodesk.Gis.Map.Workflow.Resource.Properties.Resources);
		}
		public MapCategoryAttribute(string category, Type resourceManagerHostType) : base(category)
		{
			this._type = resourceManagerHostType;
		}
		/// <summary>
		/// CategoryAttribute calls this to translate the stored category name, using the same
		/// type-based lookup as the other attributes.
		/// </summary>
		protected override string GetLocalizedString(string value)
		{
			string text = value;
			if (this._type != null)
			{
				ResourceManager resourceManager = new ResourceManager(this._type.ToString(), this._type.Assembly);
				if (resourceManager != null)
				{
					text = resourceManager.GetString(value);
				}
			}
			return text;
		}
	}
	/// <summary>
	/// Adds no behaviour, since both constructors pass straight through; lookup is that of
	/// MapWorkflowDisplayNameAttribute.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class | AttributeTargets.Property, AllowMultiple = false)]
	public class LocalizedDisplayNameAttribute : MapWorkflowDisplayNameAttribute
	{
		public LocalizedDisplayNameAttribute(string displayName) : base(displayName)
		{
		}
		public LocalizedDisplayNameAttribute(string displayName, Type resourceManagerHostType) : base(displayName, resourceManagerHostType)
		{
		}
	}
}
