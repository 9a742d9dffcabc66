/*
 * A WPF popup wrapping a bind tree control. Its three properties read and write that control
 * directly, so the popup holds no state of its own. The constructor sets the control's activity
 * name, property and expansion flag, then calls Initialize with the selected activity, the
 * property type and the popup itself. Close raises OnValueChanged while the popup is still open,
 * then hides it.
 */
using System;
using System.Diagnostics;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    public partial class MapActivityBindUIEditor : Popup
    {
        
        /// <summary>
        /// Raised by Close before IsOpen is cleared, with this popup as sender and empty EventArgs.
        /// It fires on every close, even when the value has not changed.
        /// </summary>
        public event EventHandler OnValueChanged;

        public object PropertyValue
        {
            get
            {
                return bindTreeControl.PropertyValue;
            }
            set
            {
                bindTreeControl.PropertyValue = value;
            }
        }

        public Type PropertyType
        {
            get
            {
                return bindTreeControl.PropertyType;
            }

            set
            {
                bindTreeControl.PropertyType=value;
            }
        }

        public bool ExpandEnumerables
        {
            get
            {
                return bindTreeControl.ExpandEnumerables;
            }
            set
            {
                bindTreeControl.ExpandEnumerables = value;
            }
        }

        public MapActivityBindUIEditor(Activity selectedActivity, Type propertyType, bool expandEnumerables, string currentActivityName, string currentProperty)
        {
            // This must run first, because bindTreeControl is created by the generated XAML code
            // and is null until then.
            InitializeComponent();
            bindTreeControl.CurrentActivityName = currentActivityName;
            bindTreeControl.CurrentProperty = currentProperty;
            bindTreeControl.ExpandEnumerables = expandEnumerables;
            // The control gets a reference back to this popup along with the activity and the
            // type.
            bindTreeControl.Initialize(selectedActivity, propertyType, this);
            
        }

        public void Close()
        {
            if (OnValueChanged != null)
            {
                OnValueChanged(this, new EventArgs());
            }
            this.IsOpen = false;
        }

    }
}
