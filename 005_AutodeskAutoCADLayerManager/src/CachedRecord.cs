/*
 * Keeps a record's property values in local fields instead of reading them elsewhere on each
 * access. Every field starts as DBNull.Value to mean "no value". Getters call AssureCacheValid,
 * which runs the virtual Cache only after IsCacheValid has been set to false. Setters store the
 * value and, on a change, call the matching OnXxxChanged hook from AbstractRecord, which notifies
 * listeners and may set the manager's regen flag. Per-viewport override flags and IsReconciled are
 * fixed to false here; derived classes can override them.
 */
using System ;

namespace Autodesk.AutoCAD.LayerManager
{
	abstract class CachedRecord : AbstractRecord
	{
		//
		// Stores cached values for Name, IsOn, etc.
		//
		protected object isUsed_ ;
		protected object name_ ;
		protected object isOn_;
		protected object isFrozen_;
		protected object isLocked_;
		protected object color_;
		protected object linetypeName_;
		protected object lineWeight_;
		protected object transparency_;
		protected object plotStyleName_;
		protected object isPlottable_;
		protected object viewportVisibilityCurrent_ ;
		protected object viewportVisibilityDefault_ ;
		protected object viewportColor_;
		protected object viewportLinetypeName_;
		protected object viewportLineWeight_;
		protected object viewportTransparency_;
		protected object viewportPlotStyleName_;
		protected object description_;
		protected bool isErased_ ;
		/// <summary>
		/// Starts true, so Cache never runs until some caller sets IsCacheValid to false. The code
		/// here never sets it back to true; a Cache override must do that, or every later getter
		/// reloads.
		/// </summary>
		private bool isCacheValid_ = true ;

		public CachedRecord(LayerViewManager mgr)
		{
			// Must be set before any setter runs, because the change hooks write
			// mgr_.RegenRequired.
			mgr_ = mgr ;

			// DBNull.Value means "not yet known". Until a value is set or loaded, each getter
			// returns DBNull.Value rather than null.
			isUsed_ = System.DBNull.Value ;
			name_ = System.DBNull.Value ;
			isOn_ = System.DBNull.Value ;
			isFrozen_ = System.DBNull.Value ;
			isLocked_ = System.DBNull.Value ;
			color_ = System.DBNull.Value ;
			linetypeName_ = System.DBNull.Value ;
			lineWeight_ = System.DBNull.Value ;
			transparency_ = System.DBNull.Value ;
			plotStyleName_ = System.DBNull.Value ;
			isPlottable_ = System.DBNull.Value ;
			viewportVisibilityCurrent_ = System.DBNull.Value ;
			viewportVisibilityDefault_ = System.DBNull.Value ;
			viewportColor_ = System.DBNull.Value ;
			viewportLinetypeName_ = System.DBNull.Value ;
			viewportLineWeight_ = System.DBNull.Value ;
			viewportTransparency_ = System.DBNull.Value ;
			viewportPlotStyleName_ = System.DBNull.Value ;
			description_ = System.DBNull.Value ;
			isErased_ = false ;
		}

		#region Cache Implementation
		public bool IsCacheValid
		{
			get
			{
				return isCacheValid_ ;
			}

			set
			{
				isCacheValid_ = value ;
			}
		}

		/// <summary>
		/// Does nothing in this class. Derived classes override it to fill the cached fields from
		/// their source.
		/// </summary>
		protected virtual void Cache()
		{
		}

		protected void AssureCacheValid()
		{
			if (!isCacheValid_)
				Cache() ;
		}
		#endregion

		#region Delegated Members
		public override object IsUsed
		{
			get
			{
				AssureCacheValid() ;
				return isUsed_ ;
			}

			set
			{
				// The != here compares object references. Two separately boxed equal values, such
				// as two boxed true values, count as a change and fire the hook again, while
				// setting the same instance does not.
				if (isUsed_ != value)
				{
					isUsed_ = value;
					OnIsUsedChanged() ;
				}
			}
		}
		
		public override object Name
		{
			get
			{
				AssureCacheValid() ;
				return name_ ;
			}

			set
			{
				if (name_ != value)
				{
					name_ = value ;
					OnNameChanged() ;
				}
			}
		}

		public override object IsOn
		{
			get
			{
				AssureCacheValid() ;
				return isOn_ ;
			}

			set
			{
				if (isOn_ != value)
				{
					isOn_ = value ;
					OnIsOnChanged() ;
				}
			}
		}

		public override object IsFrozen
		{
			get
			{
				AssureCacheValid() ;
				return isFrozen_ ;
			}

			set
			{
				if (isFrozen_ != value)
				{
					isFrozen_ = value ;
					OnIsFrozenChanged() ;
				}
			}
		}

		public override object IsLocked
		{
			get
			{
				AssureCacheValid() ;
				return isLocked_ ;
			}

			set
			{
				if (isLocked_ != value)
				{
					isLocked_ = value ;
					OnIsLockedChanged() ;
				}
			}
		}

		public override object Color
		{
			get
			{
				AssureCacheValid() ;
				return color_ ;
			}

			set
			{
				if (color_ != value)
				{
					color_ = value ;
					OnColorChanged() ;
				}
			}
		}


		public override object LinetypeName
		{
			get
			{
				AssureCacheValid() ;
				return linetypeName_ ;
			}

			set
			{
				if (linetypeName_ != value)
				{
					linetypeName_ = value ;
					OnLinetypeNameChanged() ;
				}
			}
		}

		public override object LineWeight
		{
			get
			{
				AssureCacheValid() ;
				return lineWeight_ ;
			}

			set
			{
				if (lineWeight_ != value)
				{
					lineWeight_ = value ;
					OnLineWeightChanged() ;
				}
			}
		}

		public override object Transparency
		{
			get
			{
				AssureCacheValid() ;
				return transparency_ ;
			}

			set
			{
				if (transparency_ != value)
				{
					transparency_ = value ;
					OnTransparencyChanged() ;
				}
			}
		}

		public override object PlotStyleName
		{
			get
			{
				AssureCacheValid() ;
				return plotStyleName_ ;
			}

			set
			{
				if (plotStyleName_ != value)
				{
					plotStyleName_ = value ;
					OnPlotStyleNameChanged() ;
				}
			}
		}

		public override object IsPlottable
		{
			get
			{
				AssureCacheValid() ;
				return isPlottable_ ;
			}

			set
			{
				if (isPlottable_ != value)
				{
					isPlottable_ = value ;
					OnIsPlottableChanged() ;
				}
			}
		}

		public override object ViewportVisibilityCurrent
		{
			get
			{
				AssureCacheValid() ;
				return viewportVisibilityCurrent_ ;
			}

			set
			{
				if (viewportVisibilityCurrent_ != value)
				{
					viewportVisibilityCurrent_ = value ;
					OnViewportVisibilityCurrentChanged() ;
				}
			}
		}

		public override object ViewportVisibilityDefault
		{
			get
			{
				AssureCacheValid() ;
				return viewportVisibilityDefault_ ;
			}

			set
			{
				if (viewportVisibilityDefault_ != value)
				{
					viewportVisibilityDefault_ = value ;
					OnViewportVisibilityDefaultChanged() ;
				}
			}
		}

		/// <summary>
		/// Fixed to false, and the setter discards its input. The Viewport*IsOverride properties
		/// below follow the same rule.
		/// </summary>
		public override bool ViewportColorIsOverride
		{
			get
			{
				return false ;
			}

			set
			{
			}
		}


		public override object ViewportColor
		{
			get
			{
				AssureCacheValid() ;
				return viewportColor_ ;
			}

			set
			{
				if (viewportColor_ != value)
				{
					viewportColor_ = value ;
					OnViewportColorChanged() ;
				}
			}
		}

		public override bool ViewportLinetypeNameIsOverride
		{
			get
			{
				return false ;
			}

			set
			{
			}
		}

		public override object ViewportLinetypeName
		{
			get
			{
				AssureCacheValid() ;
				return viewportLinetypeName_ ;
			}

			set
			{
				if (viewportLinetypeName_ != value)
				{
					viewportLinetypeName_ = value ;
					OnViewportLinetypeNameChanged() ;
				}
			}
		}

		public override bool ViewportLineWeightIsOverride
		{
			get
			{
				return false ;
			}

			set
			{
			}
		}

		public override object ViewportLineWeight
		{
			get
			{
				AssureCacheValid() ;
				return viewportLineWeight_ ;
			}

			set
			{
				if (viewportLineWeight_ != value)
				{
					viewportLineWeight_ = value ;
					OnViewportLineWeightChanged() ;
				}
			}
		}

		public override bool ViewportTransparencyIsOverride
		{
			get
			{
				return false ;
			}

			set
			{
			}
		}

		public override object ViewportTransparency
		{
			get
			{
				AssureCacheValid() ;
				return viewportTransparency_ ;
			}

			set
			{
				if (viewportTransparency_ != value)
				{
					viewportTransparency_ = value ;
					OnViewportTransparencyChanged() ;
				}
			}
		}

		public override bool ViewportPlotStyleNameIsOverride
		{
			get
			{
				return false ;
			}

			set
			{
			}
		}

		public override object ViewportPlotStyleName
		{
			get
			{
				AssureCacheValid() ;
				return viewportPlotStyleName_ ;
			}

			set
			{
				if (viewportPlotStyleName_ != value)
				{
					viewportPlotStyleName_ = value ;
					OnViewportPlotStyleNameChanged() ;
				}
			}
		}

		public override object Description
		{
			get
			{
				AssureCacheValid() ;
				return description_ ;
			}

			set
			{
				if (description_ != value)
				{
					description_ = value ;
					OnDescriptionChanged() ;
				}
			}
		}

		/// <summary>
		/// Always true here, so the IsErased setter below never throws unless a derived class
		/// returns false.
		/// </summary>
		public override bool AllowErase
		{
			get
			{
				return true ;
			}
		}

		//
		// IsErased and IsReconciled do not co-exist on the same object.
		// IsErased is used for layers, IsReconciled is used for LayerFilterKeyData-s
		//

		public override bool IsErased
		{
			get
			{
				// Reads the field directly, without AssureCacheValid.
				return isErased_ ;
			}

			set
			{
				if (!AllowErase)
				{
					throw new InvalidOperationException() ;
				}
				// No equality check, so every assignment raises OnIsErasedChanged and sets the
				// regen flag, even when the value is unchanged.
				isErased_ = value ;
				OnIsErasedChanged() ;
			}
		}

		public override bool IsReconciled
		{
			get
			{
				return false ;
			}

			set
			{
			}
		}

		#endregion
	}
}
