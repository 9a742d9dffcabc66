/*
 * Supplies the property-grid drop-down for choosing geometry types. EditValue collects the names
 * the provider supports, maps each one to a bit index, preselects the entry that matches the
 * current mask, and shows a ListBox through the editor service. It then turns the chosen
 * '+'-joined entry back into a mask. A click on the list closes the drop-down through the service
 * saved in _edSvc. For providers other than SHP the list also offers combinations, which
 * DisplayTypes and CompositeDisplayTypes build.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Windows.Forms;
using System.ComponentModel;
using System.Collections.Generic;
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class GeometryTypesEditor : UITypeEditor
    {
        /// <summary>
        /// Set on each EditValue call so that list_Click can close the drop-down that call opened.
        /// </summary>
        private IWindowsFormsEditorService _edSvc;

        #region Overriden methods
        //indicates that GeometryTypes converter uses a drop-down combobox, instead of just a button to show the modal Geometry dialog
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.DropDown;
        }
        public override object EditValue(ITypeDescriptorContext context,
            IServiceProvider provider, object value)
        {
            //get a reference to the edit service - used to
            //display the modal editor (the list box)
            IWindowsFormsEditorService edSvc = (IWindowsFormsEditorService)
                provider.GetService(typeof(IWindowsFormsEditorService));

            if (edSvc != null)
            {
                // Values of any other type, or a missing editor service, are handed back
                // unchanged.
                if (value != null && value.GetType() == typeof(CompositeGeometryType))
                {
                    _edSvc = edSvc;

                    List<String> stringList = new List<string>();
                    // Maps each listed name to its bit index, with point 0, curve 1 and surface 2,
                    // the same order CompositeGeometryType.ToString uses.
                    Dictionary<string, int> types = new Dictionary<string, int>();

                    string constPoint;
                    if (SchemaEditorForm.ProviderCapabilities.SupportPoint)
                    {
                        constPoint = LocalizedStrings.GetString("GeomList.Point");
                        stringList.Add(constPoint);
                        types.Add(constPoint, 0);
                    }

                    string constCurve;
                    if (SchemaEditorForm.ProviderCapabilities.SupportCurve)
                    {
                        constCurve = LocalizedStrings.GetString("GeomList.Curve");
                        stringList.Add(constCurve);
                        types.Add(constCurve, 1);
                    }

                    string constSurface;
                    if (SchemaEditorForm.ProviderCapabilities.SupportSurface)
                    {
                        constSurface = LocalizedStrings.GetString("GeomList.Surface");
                        stringList.Add(constSurface);
                        types.Add(constSurface, 2);
                    }

                    CompositeGeometryType cType = (CompositeGeometryType)value;
                    int preTypes = cType.Types;
                    string capability = string.Empty;

                    // Builds the current selection as names joined by '+' in stringList order, so
                    // it spells the same entry the list shows; for example mask 5 with all three
                    // types supported gives Point+Surface.
                    foreach (string strKey in stringList)
                    {
                        if ((Convert.ToInt32(preTypes) & (int)Math.Pow(2.0, types[strKey])) != 0)
                        {
                            if (string.IsNullOrEmpty(capability))
                                capability += strKey;
                            else
                                capability = capability + "+" + strKey;
                        }
                    }

                    //add a drop-down list box
                    ListBox box = new ListBox();

                    // It is a litte complicated for the part "Composite"
                    // The combination is displayed successfully
                    // But should not return switch value as int
                    if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.Shp)
                    {
                        // SHP lists single types only, so a stored combination finds no matching
                        // entry and nothing is preselected.
                        box.Items.AddRange(stringList.ToArray());
                    }
                    else
                    {
                        box.Items.AddRange(DisplayTypes(stringList).ToArray());
                    }

                    if (box.Items.IndexOf(capability) != -1)
                    {
                        box.SelectedIndex = box.Items.IndexOf(capability);
                    }

                    //hook up to the Click event
                    box.Click += new EventHandler(list_Click);

                    //show this model stuff
                    edSvc.DropDownControl(box);
                    // DropDownControl returns once the drop-down closes; if nothing was selected,
                    // the old value is returned.
                    if (box.SelectedItem != null)
                    {
                        string[] strArray = box.SelectedItem.ToString().Split('+');
                        int switchValue = 0;
                        foreach (string strKey in strArray)
                        {
                            int pow = types[strKey];
                            // Each name adds its bit, so Curve+Surface gives 2 + 4 = 6.
                            switchValue += (int)Math.Pow(2.0, pow);
                        }

                        #region Filter the Geometry
                        // Each error path reports through GMErrorHandler and then falls through to
                        // return the unchanged value.
                        if (switchValue == 0)
                        {
                            GMErrorHandler.Instance().HandleError(this, LocalizedStrings.GetString("GeomProperty.EmptyGeomType"));
                        }
                        else if (!SchemaEditorForm.ProviderCapabilities.SupportGeometryTypeCombination
                            && strArray.Length > 1)
                        {
                            GMErrorHandler.Instance().HandleError(this, LocalizedStrings.GetString("GeomProperty.NotSupportGeometryTypeCombination"));
                        }
                        else
                        {
                            // When the mask changed, the original object is updated in place and a
                            // new object is also returned; choosing the same mask returns the
                            // original value.
                            if (cType.Types != switchValue)
                            {
                                cType.Types = switchValue;
                                return new CompositeGeometryType(switchValue);
                            }
                        }
                        #endregion
                    }
                }
            }
            return value;
        }
        #endregion

        #region Private Methods

        private void list_Click(object sender, EventArgs e)
        {
            if (_edSvc != null)
            {
                _edSvc.CloseDropDown();
            }
        }

        /// <summary>
        /// Concatenates the results of CompositeDisplayTypes for every count from 0 up to the list
        /// length; with names A, B and C this yields A, B, C, A+B, A+C, B+C, A+B+C.
        /// </summary>
        private List<string> DisplayTypes(List<string> geometricTypes)
        {
            List<string> finalResult = new List<string>();
            for (int i = 0; i <= geometricTypes.Count; i++)
            {
                finalResult.AddRange(CompositeDisplayTypes(geometricTypes, i));
            }
            return finalResult;
        }

        private List<string> CompositeDisplayTypes(List<string> geometricTypes, int count)
        {
            List<string> results = new List<string>();
            // Count is how many names follow the first one; each entry starts with the name at
            // index and appends count consecutive names beginning at next. For three names, count
            // 0 gives the singles, 1 gives the three pairs, 2 gives the triple, and 3 gives
            // nothing because no index leaves enough room.
            for (int index = 0; index + count <= geometricTypes.Count; index++)
            {
                for (int next = index + 1; next + count <= geometricTypes.Count; next++)
                {
                    string type = geometricTypes[index];
                    for (int mod = 0; mod < count; mod++)
                        type += "+" + geometricTypes[next + mod];
                    // With count 0 the same single name is produced for every value of next, so
                    // repeats are dropped here.
                    if (!results.Contains(type))
                        results.Add(type);
                }
            }
            return results;
        }
        #endregion
    }
}
