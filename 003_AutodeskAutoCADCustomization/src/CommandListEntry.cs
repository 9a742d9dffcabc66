using System;


using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;

using Autodesk.AutoCAD.Customization;
using Autodesk.AutoCAD.Interop.Customization;
using Autodesk.AutoCAD.Altrek.Customization;


namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// An immutable CL record.
	/// </summary>
	public class CommandListEntry
	{
		private CustomizationSection m_resolver;
		private object m_menuMacroOrControlName;

		private CommandListFilter m_filter;


		public CommandListEntry(
			CustomizationSection resolver,
			MenuMacro menuMacro,
			CommandListFilter filter)
		{
			m_resolver = resolver;
			m_menuMacroOrControlName = menuMacro;
			m_filter = filter;

			m_controlDisplayName = null;
		}

		public CommandListEntry(CustomizationSection resolver,
		                        string controlName,
		                        CommandListFilter filter,
		                        string controlDisplayName)
		{
			m_resolver = resolver;
			m_menuMacroOrControlName = controlName;
			m_filter = filter;

			m_controlDisplayName = controlDisplayName;
		}

        public bool IsDummyCui
        {
            get { return m_resolver is DummyCustomizationSection; }
        }

		public CustomizationSection Cui
		{
			get { return m_resolver; }
		}

		public bool isMenuMacro 
		{
		    get { return m_menuMacroOrControlName is MenuMacro; }
		}

		public MenuMacro MenuMacro
		{
			get
			{
			    return !isMenuMacro ? null : ((MenuMacro)m_menuMacroOrControlName);
			}
		}

		public string Uid
		{
		    get
		    {
		        // Macros use their element id, while controls use the control name string as their
		        // uid.
		        return isMenuMacro ?
		            this.MenuMacro.ElementID :
		            ((string)m_menuMacroOrControlName);
		    }
		}

        public UidPair UidPair
        {
            get
            {
                UidPair.ControlInterfaceType contType =
                    UidPair.ControlInterfaceType.NotAControl;
                if (IsRibbonControl)
                    contType = UidPair.ControlInterfaceType.Ribbon;
                else if (IsToolbarControl)
                    contType = UidPair.ControlInterfaceType.Toolbar;
                else if (IsDashboardControl)
                    contType = UidPair.ControlInterfaceType.Dashboard;
                return new UidPair(m_resolver, Uid, contType);
            }
            
        }

		public string Icon
		{
		    get
		    {
		        if(!isMenuMacro) {
		            return "";
				}

				// When the image name is not a standard resource, the name decorated with the cui
				// is tried next; if that is not valid either, the image is transferred and the
				// undecorated name is returned.
				string name =  MainForm.IsUsingSmallImage ? 
					this.MenuMacro.macro.SmallImage : this.MenuMacro.macro.LargeImage;
				if(!Util.IsEmpty(name))
				{
					// Found one. See if it is a valid resource name first
					if(BitmapCache.isValidResourceId(name))
					{
						// If a valid standard image, then return it
						return name;
					}
					//else: not a standard Icon so check for the custom image
					//      first checking for a map file
					CustomizationSection cui = this.Cui;
					System.Diagnostics.Debug.Assert(null != cui, "Can't find source cui for menu macro");
					if(null != cui)
					{
						string customImageName = MainForm.decoratedName(name, cui);
						if(BitmapCache.isValidResourceId(customImageName))
						{
							return customImageName;
						}
						else
						{
							//Not in the current cui's directory but may be in the application support search path,
							//this copies it over (once) in the current cui folder
							Autodesk.AutoCAD.Internal.Utils.TransferBitmap(customImageName);
							//even if this fails, we expect that the real name is what will show up in the CUI
							//but it is still passed through the BitmapCache.IconForBitmap 
							//which will throw it away if it does not exist in our BitmapCache
							return name;
						}
					}
				}
				return "";
		    }
		}

        public string CommandName
        {
            get
            {
               // A control's name is looked up as the resource "PROP_Value_<name>"; if it is
               // missing or empty, the raw control name is shown instead.
               string name = isMenuMacro ?
                    this.MenuMacro.macro.Name :
                    LocalResources.GetString("PROP_Value_" + (string)m_menuMacroOrControlName);

                return (!String.IsNullOrEmpty(name)) ? name : ((string)m_menuMacroOrControlName);
            }

            set
            {
                if (isMenuMacro)
                {
                    this.MenuMacro.macro.Name = value;
                }
                else
                {
                    // For controls this overwrites the stored control name, which also changes Uid
                    // and therefore UidPair.
                    m_menuMacroOrControlName = value;
                }
            }
        }

		private string m_controlDisplayName;

		public string CommandDisplayName
		{
			get { return m_controlDisplayName; }
			set { m_controlDisplayName = value; }
		}

		public string Source
		{
		    get { return m_resolver.MenuGroupName; }
		}

		public bool Readonly
		{
		    get { return m_resolver.ReadOnly; }
		}

		public CommandListFilter Filter
		{
		    get { return m_filter; }
		}

		public bool IsLegacy
		{
		    get { return m_filter.IsLegacy; }
		}

		private bool TryGetControlType(ref ControlType type)
		{
			if (isMenuMacro)
				return false;
			try
			{

				// Checked before Parse so that an unknown name returns false without an exception;
				// the catch covers whatever Parse still rejects.
				if(!Enum.IsDefined(typeof(ControlType), m_menuMacroOrControlName))
				{
					return false;
				}
				type =
					(ControlType)Enum.Parse(
					typeof(ControlType), (string)m_menuMacroOrControlName);
			}
			catch (ArgumentException)
			{
				return false;
			}
			return true;
		}

		public bool IsToolbarControl
		{
			get
			{
			    if (isMenuMacro)
			        return false;

				// check for Ribbon Control
				if (IsRibbonControl)
				    return false;

				ControlType ctrlType = ControlType.NotAControl;
				if (!TryGetControlType(ref ctrlType))
					return false;

			    // Control types are split by their numeric value: anything below BaseDashboard is
			    // a toolbar control, BaseDashboard and above is a dashboard control.
			    return ((int)ctrlType < (int)ControlType.BaseDashboard);
			}
		}

		public bool IsDashboardControl
		{
			get
			{
			    if (isMenuMacro)
			        return false;

				// check for Ribbon Control
				if (IsRibbonControl)
				    return false;
				
				ControlType ctrlType = ControlType.NotAControl;
				if (!TryGetControlType(ref ctrlType))
					return false;

			    return ((int)ctrlType >= (int)ControlType.BaseDashboard);
			}
		}

		public bool IsRibbonControl
		{
			get
			{
			    if (isMenuMacro)
			        return false;

				// check for Ribbon Control
				if (string.IsNullOrEmpty(Source))
				    return false;

			    // Ribbon controls are recognized by their source name, not by ControlType, so the
			    // toolbar and dashboard tests exclude them first.
			    return (Source == CommandList.kRibbonControl);
			}
		}
	}
}
