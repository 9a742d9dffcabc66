/*
 * Provides choice lists for parameter editors, at present only the five text justifications, from
 * a lazily created singleton. Each list is built on first read and then shared by every caller.
 * Each choice is wrapped in a ParameterEnumerationEntry, which adds an observable IsSelected flag
 * and compares equal to another entry when their wrapped values are equal.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using ObCol = System.Collections.ObjectModel;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using System.Collections;
using Common = Autodesk.Gis.UI.StyleEditor;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel
{
    class ParameterEnumerations
    {
        private static ParameterEnumerations _Instance = null;

        /// <summary>
        /// The instance is created on first access and kept for the life of the process; the
        /// private constructor leaves this as the only way to get one.
        /// </summary>
        public static ParameterEnumerations Instance
        {
            get
            {
                if (_Instance == null)
                {
                    _Instance = new ParameterEnumerations();
                }

                return _Instance;
            }
        }
        #region "Font Style"
        /// <summary>
        /// Being static, this list and the IsSelected state of its entries are shared by every view
        /// that binds to Justifications.
        /// </summary>
        private static ICollection<ParameterEnumerationEntry> _justifications;

        public ICollection<ParameterEnumerationEntry> Justifications
        {
            get
            {
                if (_justifications == null)
                {
                    // An ObservableCollection, so bound lists see later changes. The fixed order
                    // is Left, Center, Right, Justified, FromAlignment.
                    _justifications = new ObservableCollection<ParameterEnumerationEntry>();

                    _justifications.Add(new ParameterEnumerationEntry(Justification.Left));
                    _justifications.Add(new ParameterEnumerationEntry(Justification.Center));
                    _justifications.Add(new ParameterEnumerationEntry(Justification.Right));
                    _justifications.Add(new ParameterEnumerationEntry(Justification.Justified));
                    _justifications.Add(new ParameterEnumerationEntry(Justification.FromAlignment));
                }

                return _justifications;
            }
        }
        #endregion

        private ParameterEnumerations()
        {
        }
   
    }

    class ParameterEnumerationEntry : ViewModelBase
    {
        private object _value;
        private bool _selected;
     
        public ParameterEnumerationEntry(object value)
        {
            _value = value;
            _selected = false;
        }

        public object Value
        {
            get
            {
                return _value;
            }
        }

        /// <summary>
        /// The setter raises the change notice on every assignment, even when the value is
        /// unchanged.
        /// </summary>
        public bool IsSelected
        {
            get
            {
                return _selected;
            }

            set
            {
                _selected = value;
                OnPropertyChanged("IsSelected");
            }
        }

        /// <summary>
        /// Entries match by wrapped value, so a new entry built from Justification.Center equals
        /// the one in the shared list. This makes lookups in the list work without holding the
        /// original entry.
        /// </summary>
        public override bool Equals(object obj)
	    {
		    if (obj == null)
		    {
			    return false;
		    }

		    if (!(obj is ParameterEnumerationEntry))
		    {
			    return false;
		    }

		    return _value.Equals(((ParameterEnumerationEntry)obj).Value);
	    }
    }
}
