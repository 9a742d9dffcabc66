/*
 * Wraps a checked list box: SetContent fills it with strings and checks some of them, and
 * SelectedStrings returns the checked ones.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public partial class StringsPickerEditorControl : UserControl
    {
       public StringsPickerEditorControl()
       {
           InitializeComponent();
       }
 
       /// <summary>
       /// Assumes the box starts empty and every selected value is in availableValues. Check
       /// positions come from IndexOf in availableValues, and a missing value gives -1, which
       /// SetItemChecked rejects.
       /// </summary>
       public void SetContent(List<string> availableValues, List<string> selectedValues)
       {
           foreach (string name in availableValues)
           {
               this.stringListBox.Items.Add(name);
           }

           foreach (string name in selectedValues)
           {
               this.stringListBox.SetItemChecked(availableValues.IndexOf(name), true);
           }
        }

       /// <summary>
       /// Builds a new list on each read, holding the checked items in their display order.
       /// </summary>
       public List<string> SelectedStrings
       {
           get
           {
               List<string> positions = new List<string>();
               foreach (string item in this.stringListBox.CheckedItems)
               {
                   positions.Add(item);
               }
               return positions;
           }
       }
    }
}
