/*
 * Defines the shared base for records in the layer manager, such as layers and filters: abstract
 * property slots, name and transparency checks, and change notification. The validators trim the
 * input, test it, and on rejection show a warning before returning false. Warnings go through a
 * plain message box, a task dialog or mgr_.ShowMessage, depending on whether the call comes from
 * the filter tree and on the IsXP test. Each OnXxxChanged hook raises PropertyChanged, and most
 * also set mgr_.RegenRequired. Derived classes must set mgr_ before any validator or hook runs,
 * because every hook that sets RegenRequired and most validator paths use it.
 */
using System ;
using System.Windows.Forms ;
using System.ComponentModel ;

namespace Autodesk.AutoCAD.LayerManager
{
	abstract class AbstractRecord
	{
		/// <summary>
		/// Numeric status codes for a record. kNull and kUnused share the value 0, so the two
		/// compare equal and cannot be told apart once stored.
		/// </summary>
		public enum StatusType
		{
			kNull = 0,
			kUnused = 0,
			kUsed = 1,
			kCurrent = 2,
			kVPUsed = 3,
			kVPUnused = 4,
			kVPCurrent = 5,
			kErased = 6
		} ;

		/// <summary>
		/// Owning manager. The code here uses it for name lookups, the current database, the task
		/// dialog parent, ShowMessage and the RegenRequired flag.
		/// </summary>
		protected LayerViewManager mgr_ ;

		#region Delegated Members
		/// <summary>
		/// Most values are typed as object, so a derived class can hold a non-value marker
		/// (CachedRecord uses DBNull.Value) beside real values. The IsOverride flags are plain
		/// bool.
		/// </summary>
		public abstract object IsUsed { get ; set ; }
		public abstract object Name { get ; set ; }
		public abstract object IsOn { get; set; }
		public abstract object IsFrozen { get; set; }
		public abstract object IsLocked { get; set; }
		public abstract object Color { get; set; }
		public abstract object LinetypeName { get; set; }
		public abstract object LineWeight { get; set; }
		public abstract object Transparency { get; set ; }
		public abstract object PlotStyleName { get; set; }
		public abstract object IsPlottable { get; set; }
		public abstract object ViewportVisibilityCurrent { get; set ; }
		public abstract object ViewportVisibilityDefault { get ; set ; }
		public abstract bool ViewportColorIsOverride { get; set; }
		public abstract object ViewportColor { get; set; }
		public abstract bool ViewportLinetypeNameIsOverride { get; set; }
		public abstract object ViewportLinetypeName { get; set; }
		public abstract bool ViewportLineWeightIsOverride { get; set; }
		public abstract object ViewportLineWeight { get; set; }
		public abstract bool ViewportTransparencyIsOverride { get; set; }
		public abstract object ViewportTransparency { get; set; }
		public abstract bool ViewportPlotStyleNameIsOverride { get; set; }
		public abstract object ViewportPlotStyleName { get; set; }
		public abstract object Description { get; set; }
		public abstract bool AllowErase { get; }
		public abstract bool IsErased { get; set; }
		public abstract bool IsReconciled { get; set; }
		#endregion

		#region Validation Functions
		/// <summary>
		/// Overload for callers outside the filter tree, so it never takes the plain message box
		/// path.
		/// </summary>
		public bool ValidateName(string val)
		{
			return ValidateName(val, false) ;
		}
			
		public bool ValidateTransparency(string val)
		{
			return ValidateTransparency(val, false) ;
		}

		private void ShowMessageBox(string message)
		{
			MessageBox.Show(message, Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.Product, MessageBoxButtons.OK, MessageBoxIcon.Warning);
		}

		private static System.Version XPVersion
		{
			get
			{
				return new System.Version("5.1.0");
			}
		}

		private static System.Version VistaVersion
		{
			get
			{
				return new System.Version("6.0.5243");
			}
		}

		/// <summary>
		/// Caches the IsXP result for the whole process; null means the OS version has not been
		/// checked yet.
		/// </summary>
		private static System.Nullable<bool> bIsXP_ = null;

		private static bool IsXP
		{
			get
			{
				if (!bIsXP_.HasValue)
				{
					System.OperatingSystem os = System.Environment.OSVersion;
					// Any platform other than Win32NT counts as not XP. On Win32NT the version
					// must be at least XPVersion and below VistaVersion.
					if(os.Platform != System.PlatformID.Win32NT)
					{
						//Not windows at all
						bIsXP_ = false;
					}
					else
					{
						bIsXP_ = ((os.Version.CompareTo(XPVersion) >= 0) && (os.Version.CompareTo(VistaVersion) < 0));
					}
				}

				return bIsXP_.Value;
			}
		}

		//[COMDEVELOPMENT:7898] The bIsFromFilterTree and ShowMessageBox members here are meant to show alert when user has XP OS
		//due to a missing dialog on XP when user creates a filter with an empty string

		public bool ValidateName(string val, bool bIsFromFilterTree)
		{
			bool ok = true; 
			// Selects the resource key family: "Layer" for every record except FilterRecord. For
			// example, the title key becomes "InvalidLayerNameTitle" or "InvalidFilterNameTitle".
			string entityType = "Layer";

			if(this is FilterRecord)
				entityType = "Filter";
			
			// Surrounding spaces are ignored, so "  " counts as empty and " A " is checked as "A".
			string proposedName = val.Trim() ;
			
			if (proposedName.Length == 0)
			{
				if(bIsFromFilterTree && IsXP)
					ShowMessageBox(LocalResources.GetString(entityType + "ErrorTooFewChars"));
				else	
					Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.ShowInvalidNameEmptyNameTD(LocalResources.GetString("Invalid" + entityType + "NameTitle"), LocalResources.GetString("InvalidTDName"), mgr_.TaskDialogParent);
				ok = false ;
			}
			else
			{
				LayerRecord layerRecord;
				LayerFilterProxy layerFilterProxy;
				// The duplicate test skips the record itself, so re-entering a record's own name
				// passes. A record that is neither a LayerRecord nor a FilterRecord gets no
				// duplicate test. A duplicate returns false at once without the symbol-name check.
				if (this is LayerRecord)
				{
					layerRecord = mgr_.FindLayer(proposedName) ;
					if (layerRecord != null && layerRecord != this)
					{
						Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.ShowDuplicateNameErrorTD(LocalResources.GetString("Invalid" + entityType + "NameTitle"), proposedName, mgr_.TaskDialogParent);
						return false ;
					}
				}
				else if (this is FilterRecord)
				{
					layerFilterProxy = mgr_.FindFilter(proposedName) ;
					if (layerFilterProxy != null && layerFilterProxy.FilterRecord != this)
					{
						if(bIsFromFilterTree && IsXP)
							ShowMessageBox(LocalResources.GetString(entityType + "ErrorNonUniqueName"));
						else	
							Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.ShowDuplicateNameErrorTD(LocalResources.GetString("Invalid" + entityType + "NameTitle"), proposedName, mgr_.TaskDialogParent);
						return false ;
					}
				}
				
				// Checks the characters and length of the trimmed name against the database's
				// compatibility mode. Only the status codes handled below produce a message or a
				// false result.
				Autodesk.AutoCAD.Runtime.ErrorStatus br = Autodesk.AutoCAD.DatabaseServices.SymbolUtilityServices.ValidateCompatibleSymbolName(proposedName, true, false, Autodesk.AutoCAD.DatabaseServices.SymbolUtilityServices.IsCompatibilityMode(mgr_.CurrentDatabase)) ;
				switch (br)
				{
					case Autodesk.AutoCAD.Runtime.ErrorStatus.OK :
						break ;
					case Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput:
						// Extended names take a different explanatory resource than classic names.
						// The same title and heading keys are used in both branches.
						if (mgr_.CurrentDatabase.AllowExtendedNames)
						{
							string message = null;
							if(entityType == "Layer")
								message = LocalResources.GetString("IDS_NOM_BAD_CHARSET_ESN_LAYER");
							else
								message = LocalResources.GetString("IDS_NOM_BAD_CHARSET_ESN_FILTER");
							
							if(bIsFromFilterTree && IsXP)
								ShowMessageBox(LocalResources.GetString(entityType + "ErrorInvalidChars") + "\n\n" + message);
							else
								mgr_.ShowMessage(LocalResources.GetString("Invalid" + entityType + "NameTitle"), 
											 LocalResources.GetString(entityType + "ErrorInvalidChars"),
											 message);
						}
						else
						{
							string message = null;
							if(entityType == "Layer")
								message = LocalResources.GetString("IDS_NOM_BAD_CHARSET_LAYER");
							else
								message = LocalResources.GetString("IDS_NOM_BAD_CHARSET_FILTER");

							if(bIsFromFilterTree && IsXP)
								ShowMessageBox(LocalResources.GetString(entityType + "ErrorInvalidChars") + "\n\n" + message);
							else
								mgr_.ShowMessage(LocalResources.GetString("Invalid" + entityType + "NameTitle"), 
											 LocalResources.GetString(entityType + "ErrorInvalidChars"),
											 message);
						}
						ok = false ;
						break ;
					default :
						if (br == Autodesk.AutoCAD.Runtime.ErrorStatus.TooLongName)
						{
							// The limit shown to the user is 31 characters, or 255 when the
							// database allows extended names. It goes into the format string of
							// the resource <Layer|Filter>ErrorMoreThanMaxChars.
							int maxchars = 31 ;
							if (mgr_.CurrentDatabase.AllowExtendedNames)
								maxchars = 255 ;

							if(bIsFromFilterTree && IsXP)
								ShowMessageBox(LocalResources.GetString("Invalid" + entityType + "Name") + "\n\n" +
									       string.Format(LocalResources.GetString(entityType + "ErrorMoreThanMaxChars"), maxchars));
							else
								mgr_.ShowMessage(LocalResources.GetString("Invalid" + entityType + "NameTitle"), 
										LocalResources.GetString("Invalid" + entityType + "Name"),
										string.Format(LocalResources.GetString(entityType + "ErrorMoreThanMaxChars"), maxchars)) ;
							ok = false ;
						}
						// Any status other than OK, InvalidInput or TooLongName leaves ok true, so
						// the name is accepted.
						break ;
				}
			}
			return ok ;
	 	}
		
		/// <summary>
		/// Accepts only whole numbers from 0 to 90, after trimming. For example, " 45 " passes;
		/// "91", "-5", "4.5" and "" fail. A very long digit string fails because TryParse reports
		/// overflow.
		/// </summary>
		public bool ValidateTransparency(string val, bool bIsFromFilterTree)
		{
			bool ok = true ;
			string sTrans = val.Trim();
			if (sTrans.Length == 0)
			{
				ok = false ;
			}
			else
			{
				for (int i = 0 ; i < sTrans.Length ; i++)
				{
					// The digit scan rejects signs, decimal points and inner spaces before
					// parsing.
					if (!Char.IsDigit(sTrans[i]))
					{
						ok = false;
						break ;
					}
				}

				if(ok)
				{
					long lTrans = 0;
					try
					{
						// Parses the untrimmed val. Leading and trailing spaces are still
						// accepted, because the default integer style allows them.
						ok = long.TryParse(val, out lTrans) ;
						if(ok)
						{
							if(lTrans < 0 || lTrans > 90)
								ok = false ;
						}
					}
					catch
					{
						ok = false;
					}
				}
			}
			
			// A single warning covers every rejection cause. Only the title key depends on whether
			// this is a layer or a filter.
			if (!ok)
			{
				string entityType = "Layer";

				if(this is FilterRecord)
					entityType = "Filter";

				if(bIsFromFilterTree && IsXP)
					ShowMessageBox(LocalResources.GetString("InvalidTransparencyValue") + "\n\n" + LocalResources.GetString("EnterValidTransparency"));
				else
					mgr_.ShowMessage(LocalResources.GetString("Invalid" + entityType + "TransparencyTitle"),
									 LocalResources.GetString("InvalidTransparencyValue"), 
									 LocalResources.GetString("EnterValidTransparency"));
			}

			return ok ;
		}
		#endregion

		#region INotifyPropertyChanged Members
		public event PropertyChangedEventHandler PropertyChanged =null ;
		//
		// This member is protected so that AbstractRecord-derived classes can indicate
		// changes to their public properties.
		//
		protected virtual void OnPropertyChanged(string propertyName)
		{
			// Raises the event only when a handler is attached.
			if (PropertyChanged != null)
			{
				PropertyChanged(this, new PropertyChangedEventArgs(propertyName)) ;
			}
		}

		/// <summary>
		/// Every hook in this region except OnNameChanged and OnIsOnChanged sets mgr_.RegenRequired
		/// to 1 before notifying. Keep that split when adding a property.
		/// </summary>
		protected virtual void OnIsUsedChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("IsUsed") ;
		}

		protected virtual void OnNameChanged()
		{
			OnPropertyChanged("Name") ;
		}

		protected virtual void OnIsOnChanged()
		{
			OnPropertyChanged("IsOn") ;
		}

		protected virtual void OnIsFrozenChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("IsFrozen") ;
		}

		protected virtual void OnIsLockedChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("IsLocked") ;
		}

		protected virtual void OnColorChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("Color") ;
		}

		protected virtual void OnLinetypeNameChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("LinetypeName") ;
		}

		protected virtual void OnLineWeightChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("LineWeight") ;
		}

		protected virtual void OnTransparencyChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("Transparency") ;
		}
		protected virtual void OnPlotStyleNameChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("PlotStyleName") ;
		}

		protected virtual void OnIsPlottableChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("IsPlottable") ;
		}

		protected virtual void OnViewportVisibilityCurrentChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("ViewportVisibilityCurrent") ;
		}

		protected virtual void OnViewportVisibilityDefaultChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("ViewportVisibilityDefault") ;
		}

		protected virtual void OnViewportColorChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("ViewportColor") ;
		}

		protected virtual void OnViewportLinetypeNameChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("ViewportLinetypeName") ;
		}

		protected virtual void OnViewportLineWeightChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("ViewportLineWeight") ;
		}

		protected virtual void OnViewportTransparencyChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("ViewportTransparency") ;
		}

		protected virtual void OnViewportPlotStyleNameChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("ViewportPlotStyleName") ;
		}

		protected virtual void OnDescriptionChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("Description") ;
		}

		protected virtual void OnIsErasedChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("IsErased") ;
		}
		protected virtual void OnIsReconciledChanged()
		{
			mgr_.RegenRequired = 1 ;
			OnPropertyChanged("IsReconciled") ;
		}
		#endregion
	}
}
