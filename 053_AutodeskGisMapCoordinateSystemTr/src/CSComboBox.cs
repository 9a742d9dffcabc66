using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Autodesk.Gis.Map.CoordinateSystem.Tracker
{
   public class CsComboBox : ComboBox
    {
       public TrackerControlsGroup m_parent;

       /// <summary>
       /// The mouse down event occurs before the key down event therefore
       /// the state of focus is not yet determined when the key down event occurs.
       /// For this reason we set the focus and if the drop down list is open then close it.
       /// </summary>
       /// <param name="e"></param>
       protected override void OnPreviewMouseDown(MouseButtonEventArgs e)
       {
           // Focus moves to the search box before the base handler runs, so later key events start
           // from a known focus.
           Keyboard.Focus(m_parent.TextboxSearchCs);

           base.OnPreviewMouseDown(e);
       }

       /// <summary>
       /// If the drop down list is open then arrow keys will navigate items within the list.
       /// In all other cases keyboard focus is set on the search textbox.
       /// </summary>
       /// <param name="e"></param>
       protected override void OnPreviewKeyDown(KeyEventArgs e)
       {
           DependencyObject keyboardScope = FocusManager.GetFocusScope(this);

           IInputElement elementWithFocus = FocusManager.GetFocusedElement(keyboardScope);

           // Any key other than navigation, Enter or Tab sends focus back to the search box, with
           // the caret at the end so typing appends.
           if ((elementWithFocus != m_parent.TextboxSearchCs) &&
               (e.Key != Key.Down) &&
               (e.Key != Key.Up) &&
               (e.Key != Key.Return) &&
               (e.Key != Key.Tab))
           {
               Keyboard.Focus(m_parent.TextboxSearchCs);
               m_parent.TextboxSearchCs.Select(m_parent.TextboxSearchCs.Text.Length, 0);
           }
           else if ((e.Key == Key.Down) &&
                    (elementWithFocus == m_parent.TextboxSearchCs))
           {
               IsDropDownOpen = true;

               int index = m_parent.ListviewSearchCs.SelectedIndex;

               if (-1 == index)
               {
                   index = 0;
               }

               // The container can be null when the item has not been generated yet, for example
               // when the list is empty; focus then falls to the scope instead of a row.
               ListViewItem item = (ListViewItem)
                   this.m_parent.ListviewSearchCs.ItemContainerGenerator.ContainerFromIndex(index);

               Keyboard.Focus(m_parent.ListviewSearchCs);
               FocusManager.SetFocusedElement(keyboardScope, item);
           }

           base.OnPreviewKeyDown(e);
       }
   }
}
