/*
 * Provides two drop-down editors for picking the property names of an association in the property
 * grid. IdentityPropertysEditor lists the data properties of the associated class found by
 * GetAssociatedClass. ReverseIdentityPropertysEditor lists the data properties of the class that
 * owns the edited property, leaving that property out. Both open a StringsPickerEditorControl
 * seeded with a copy of the current selection. They return a new list only when the picked names
 * differ, and otherwise hand back the object they were given.
 */
using OSGeo.FDO.Schema;
using System.Collections.Generic;
using System.Windows.Forms.Design;
using System.Drawing.Design;
using System;
using System.ComponentModel;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// multi-value editor for feature class identity properties
    /// </summary>
    public class IdentityPropertysEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.DropDown;
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            // Without the editor service nothing is shown and the value is returned unchanged.
            IWindowsFormsEditorService service = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
            if (service != null)
            {
                List<string> strList = new List<string>();
                // With no resolvable associated class there is nothing to choose from, so the edit
                // stops with a localized exception instead of opening an empty picker.
                FeatureClass fc = AssociationPropertyAttributesCollection.GetAssociatedClass(context.Instance as AssociationPropertyAttributesCollection);
                if (fc != null)
                {
                    // Only data properties are offered. Every child of the class is cast to
                    // Property.
                    foreach (Item i in fc.Children)
                    {
                        Property p = (Property)i;
                        if (p.PropertyType == PropertyType.PropertyType_DataProperty)
                        {
                            strList.Add(p.Name);
                        }
                    }
                }
                else
                {
                    throw new Exception(LocalizedStrings.GetString("AssocProp.NoAssocClass"));
                }

                // The picker gets a copy, leaving the original list untouched. A value that is not
                // a List<string> starts from an empty selection.
                List<string> alreadySelected = value as List<string>;
                // create a copy incase user cancels it.
                List<string> selectedStringsCopy;
                if (alreadySelected != null)
                {
                    selectedStringsCopy = new List<string>(alreadySelected.ToArray());
                }
                else
                {
                    selectedStringsCopy = new List<string>();
                }

                StringsPickerEditorControl strPicker = new StringsPickerEditorControl();

                strPicker.SetContent(strList, selectedStringsCopy);
                // Blocks until the drop-down closes; the picker's selection is read after that.
                service.DropDownControl(strPicker);

                List<string> selectedString = strPicker.SelectedStrings;

                // The copy is refilled with the picker's result, and it becomes the returned value
                // if anything changed.
                selectedStringsCopy.Clear();

                foreach (string s in selectedString)
                {
                    selectedStringsCopy.Add(s);
                }
                // the alreadySelected == null means it is IdentityPropertys, no ReverseIdentityPropertys.
                // In this case, no Driven Property will be changed
                if (alreadySelected == null)
                {
                    value = selectedStringsCopy;
                }
                // different item count
                else if (alreadySelected.Count != selectedStringsCopy.Count)
                {
                    // A change is detected by a different count, or by a picked name missing from
                    // the old list. The same names in another order count as unchanged. Example:
                    // old [A,B] with picked [B,A] keeps the old list, while picked [A,C] returns
                    // the new one.
                    value = selectedStringsCopy;
                }
                else
                {
                    // different item value
                    foreach (string s in selectedStringsCopy)
                    {
                        if (!alreadySelected.Contains(s))
                        {
                            value = selectedStringsCopy;
                            break;
                        }
                    }
                }
            }
            // When nothing changed, the same object that came in goes back out.
            return value;
        }
    }
    /// <summary>
    /// Uses the same picker flow as IdentityPropertysEditor, but takes its choices from the class
    /// that owns the edited property.
    /// </summary>
    public class ReverseIdentityPropertysEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.DropDown;
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            IWindowsFormsEditorService service = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
            if (service != null)
            {
                List<string> strList = new List<string>();
                // Reads the owner's own class rather than the associated class, so this list does
                // not depend on AssociatedClass.
                FeatureClass fc = ((context.Instance as AssociationPropertyAttributesCollection).Owner.WeakParent as FeatureClass);
                foreach (Item i in fc.Children)
                {
                    Property p = (Property)i;
                    if (p.PropertyType == PropertyType.PropertyType_DataProperty)
                    {
                        // The reference comparison drops only the edited property object itself
                        // from the choices.
                        if (!object.ReferenceEquals(p, (context.Instance as AssociationPropertyAttributesCollection).Owner))
                        {
                            strList.Add(p.Name);
                        }
                    }
                }
                // From here the steps match IdentityPropertysEditor: copy the selection, pick,
                // then return a new list only if the count or the names changed.
                List<string> alreadySelected = value as List<string>;
                List<string> selectedStringsCopy;
                if (alreadySelected != null)
                {
                    selectedStringsCopy = new List<string>(alreadySelected.ToArray());
                }
                else
                {
                    selectedStringsCopy = new List<string>();
                }

                StringsPickerEditorControl strPicker = new StringsPickerEditorControl();
                
                strPicker.SetContent(strList, selectedStringsCopy);
                service.DropDownControl(strPicker);

                List<string> selectedString = strPicker.SelectedStrings;

                selectedStringsCopy.Clear();

                foreach (string s in selectedString)
                {
                    selectedStringsCopy.Add(s);
                }
                // the alreadySelected == null means it is IdentityPropertys, no ReverseIdentityPropertys.
                // In this case, no Driven Property will be changed
                if (alreadySelected == null)
                {
                    value = selectedStringsCopy;
                }
                // different item count
                else if (alreadySelected.Count != selectedStringsCopy.Count)
                {
                    value = selectedStringsCopy;
                }
                else
                {
                    // different item value
                    foreach (string s in selectedStringsCopy)
                    {
                        if (!alreadySelected.Contains(s))
                        {
                            value = selectedStringsCopy;
                            break;
                        }
                    }
                }
            }
            return value;
        }
    }
}
