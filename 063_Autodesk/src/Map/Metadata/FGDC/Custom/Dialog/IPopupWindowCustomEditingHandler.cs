/*
 * Contract for a popup value editor that raises events around editing and exposes the edited
 * result and display text.
 */
namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog {
	using System;

	public interface IPopupWindowCustomEditingHandler {
		bool ValueChanged { 
            get; 
        }

		object ReturnValue { 
            get; 
        }

		string DisplayValue { 
            get; 
        }
        
		event EventHandler EditEnd;

		event EventHandler EditStart;

		void StartEdit();
	}
}
