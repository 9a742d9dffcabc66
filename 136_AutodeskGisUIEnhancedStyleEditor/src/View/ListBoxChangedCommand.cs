/*
 * An ICommand that, given a CommandListBox, re-runs that box's SelectionChangedCommand with its
 * selected item; any other parameter is ignored.
 */
using System;
using System.Windows.Input;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using System.Windows.Controls;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View
{
    class ListBoxChangedCommand: ICommand
    {
        #region ICommand Members

        public ListBoxChangedCommand()
        {
        }

        public bool CanExecute(object parameter)
        {
            return true;
        }

        /// <summary>
        /// Never raised, since CanExecute always returns true.
        /// </summary>
        public event EventHandler CanExecuteChanged;

        public void Execute(object parameter)
        {
            CommandListBox box = parameter as CommandListBox;
            if (box != null)
            {
                box.SelectionChangedCommand.Execute(box.SelectedItem);
            }
        }

        #endregion
    }
}
