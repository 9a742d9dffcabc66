/*
 * Static helpers for the geoprocessing overlay activities. They map an overlay kind to its
 * operation keyword, label the geometry of a feature class, and turn a library path into a feature
 * source URI. They also convert lengths and areas through a native unit routine, read the unit and
 * tolerance of a feature source's spatial context, and check an output name against the values
 * stored in existing feature sources. Two WPF handlers restrict a tolerance text box to decimal
 * and exponent input. UnitConversion depends on GetConvertFactor, which normalizes the URI first.
 * GetSourceUnitTypeFromFeatureSource chains the unit-code lookup with the code-to-enum mapping.
 * Services are fetched on each call, and no state is kept between calls.
 */
using System;
using System.IO;
using System.Xml;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.Platform;
using AcMapServiceType = OSGeo.MapGuide.MgServiceType;
using System.Collections.Generic;
using System.Collections.Specialized;
using Autodesk.Windows;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities.GeoProcessingActivities
{
    internal class OverlayUtils
    {
        /// <summary>
        /// The native routine takes unit names as text. The callers pass the enum member names
        /// through ToString, and the result comes back through the out parameter.
        /// </summary>
        [DllImport("acdb18.dll", CharSet = CharSet.Auto, CallingConvention = CallingConvention.Cdecl)]
        public static extern void acutCvUnit(double value, string oldunit, string newunit, out double result);

        /// <summary>
        /// Any value not listed gives "invalid". SymmetricDifference is the one case whose keyword
        /// differs from its name.
        /// </summary>
        internal static string GetOverlayType(OverlayType overlayType)
        {
            switch (overlayType)
            {
                case OverlayType.Intersect:
                    return "intersect";
                case OverlayType.Union:
                    return "union";
                case OverlayType.Erase:
                    return "erase";
                case OverlayType.Identity:
                    return "identity";
                case OverlayType.Clip:
                    return "clip";
                case OverlayType.Paste:
                    return "paste";
                case OverlayType.SymmetricDifference:
                    return "xor";
                default:
                    return "invalid";
            }
        }

        internal static string GetGeometryType(MgClassDefinition classDef)
        {
            MgPropertyDefinitionCollection propertyDefinitions = classDef.GetProperties();
            // If the default geometry property is not geometric, the `as` cast gives null, and
            // reading GeometryTypes on the next line throws.
            MgGeometricPropertyDefinition geomPropDef = propertyDefinitions.GetItem(classDef.DefaultGeometryPropertyName) as MgGeometricPropertyDefinition;
            int geometricTypes = geomPropDef.GeometryTypes;
            string geomType = string.Empty;

            // GeometryTypes is a bit mask. A single point, curve or surface bit gives its own
            // label, and the listed combinations give "(Multi-Geometry)". Any other mask, such as
            // solid alone, leaves the result as an empty string.
            switch (geometricTypes)
            {
                case MgFeatureGeometricType.mfgtPoint:
                    geomType = "(Points)";
                    break;
                case MgFeatureGeometricType.mfgtCurve:
                    geomType = "(Lines)";
                    break;
                case MgFeatureGeometricType.mfgtSurface:
                    geomType = "(Polygons)";
                    break;
                case MgFeatureGeometricType.mfgtPoint | MgFeatureGeometricType.mfgtCurve:
                case MgFeatureGeometricType.mfgtCurve | MgFeatureGeometricType.mfgtSurface:
                case MgFeatureGeometricType.mfgtPoint | MgFeatureGeometricType.mfgtSurface:
                case MgFeatureGeometricType.mfgtPoint | MgFeatureGeometricType.mfgtCurve | MgFeatureGeometricType.mfgtSurface:
                case MgFeatureGeometricType.mfgtPoint | MgFeatureGeometricType.mfgtCurve | MgFeatureGeometricType.mfgtSurface | MgFeatureGeometricType.mfgtSolid:
                    geomType = "(Multi-Geometry)";
                    break;
            }
            return geomType;
        }

        internal static string GeneratePlatformFSUri(string internalUri)
        {
            // Input already in feature source URI form is returned unchanged, so calling this
            // twice gives the same result.
            if (internalUri.StartsWith("Library://") && internalUri.EndsWith(".FeatureSource"))
            {
                return internalUri;
            }
            internalUri = internalUri.Replace("\\", "/");
            internalUri = internalUri.Replace(":", "$");
            internalUri = "Library://" + internalUri + ".FeatureSource";
            return internalUri;
        }

        /// <summary>
        /// "(Points)" is always present, and "(Lines)" is added only for point or polygon input. A
        /// "(Lines)" input therefore yields only points, and a null input throws.
        /// </summary>
        internal  static StringCollection GenerateGeomFilter(string geomType)
        {
            StringCollection geomCollection = new StringCollection();
            geomCollection.Add("(Points)");
            if (geomType.Equals("(Points)") || geomType.Equals("(Polygons)"))
            {
                geomCollection.Add("(Lines)");
            }
            return geomCollection;
        }

        /// <summary>
        /// Converts a length between units. Degrees (a geographic source) are bridged
        /// through meters, using the per-degree factor of the feature source's ellipsoid.
        /// </summary>
        internal static double UnitConversion(double value,LengthUnitType sourceUnitType,LengthUnitType destUnitType,string featureSource)
        {
            double result = 0.0;
            // A degree source is first turned into meters. For example, 0.5 degrees with a factor
            // of 111319.5 gives 55659.75, and the native call then sees "meters" as the source
            // unit.
            if (sourceUnitType == LengthUnitType.degrees)
            {
                double convertFactor = GetConvertFactor(featureSource);
                value *= convertFactor;
                sourceUnitType = LengthUnitType.meters;
            }
            // The conversion goes to meters first, then divides by meters per degree. For example,
            // 222639 m with a factor of 111319.5 gives 2 units. If both sides are degrees, the
            // factor is applied and removed, and the value comes back unchanged.
            if (destUnitType == LengthUnitType.degrees)
            {
                double convertFactor = GetConvertFactor(featureSource);
                destUnitType = LengthUnitType.meters;
                // The value is converted to meters before dividing, so any linear source unit can
                // reach degrees.
                acutCvUnit(value, sourceUnitType.ToString(), destUnitType.ToString(), out result);
                result /= convertFactor;
            }
            else
            {
                // Here neither side is in degrees, or the source has already been turned into
                // meters, so one native call does the whole conversion.
                acutCvUnit(value, sourceUnitType.ToString(), destUnitType.ToString(), out result);
            }
            return result;
        }

        /// <summary>
        /// Area conversion has no degree handling and no ellipsoid factor; it passes the enum names
        /// straight to the native routine.
        /// </summary>
        internal static double UnitConversion(double value, AreaUnitType sourceUnitType, AreaUnitType destUnitType,string featureSource)
        {
            double result = 0.0;
            acutCvUnit(value, sourceUnitType.ToString(), destUnitType.ToString(), out result);
            return result;
        }

        internal static double GetConvertFactor(string sourceFeatureSource)
        {
            // This value is returned whenever no ellipsoid can be read: no spatial context, a
            // coordinate system that cannot be created, or any exception inside the try.
            double result = 111319.5;
            // The service lookup sits outside the try, so an exception thrown by GetService itself
            // reaches the caller. A null service instead fails inside the try and the fallback
            // factor is returned.
            AcMapFeatureService featureService = AcMapServiceFactory.GetService(AcMapServiceType.FeatureService) as AcMapFeatureService;
            try
            {
                sourceFeatureSource = GeneratePlatformFSUri(sourceFeatureSource);
                MgResourceIdentifier resId = new MgResourceIdentifier(sourceFeatureSource);
                MgSpatialContextReader spatialContextReader = featureService.GetSpatialContexts(resId, true);
                try
                {
                    // Only the first spatial context is read; any others are ignored.
                    if (spatialContextReader.ReadNext())
                    {
                        MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
                        MgCoordinateSystem sourceCS = csFactory.Create(spatialContextReader.CoordinateSystemWkt);
                        MgCoordinateSystemEllipsoid ellipsoid = sourceCS.GetEllipsoidDefinition();
                        double equatorialRadius = ellipsoid.GetEquatorialRadius();
                        // One degree of arc on the equator is the radius times π/180. For example,
                        // a radius of 6000000 m gives about 104719.76 m per degree.
                        result = (Math.PI / 180) * equatorialRadius;
                    }
                }
                finally
                {
                    // The reader is closed even when creating the coordinate system throws, before
                    // the outer catch swallows that exception.
                    spatialContextReader.Close();
                }
            }
            catch (Exception)
            {
            }
            return result;
        }

        internal static void GetSourceUnitTypeFromFeatureSource(string featureSource, out LengthUnitType sourceLinearUnitType, out AreaUnitType sourceAreaUnitType, out double unitLength)
        {
            int unitCode;

            GetUnitCodeAndLength(featureSource, out unitCode, out unitLength);
            GetUnitTypesFromUnitCode(unitCode, out sourceLinearUnitType, out sourceAreaUnitType);
        }

        internal static void GetUnitCodeAndLength(string featureSource, out int unitCode, out double unitLength)
        {
            // These defaults are what the caller gets when no spatial context yields a usable
            // coordinate system, or when the service calls fail.
            unitCode = 2; // default is feet
            unitLength = 0.0; // dummy value
            try
            {
                AcMapFeatureService featureService = AcMapServiceFactory.GetService(AcMapServiceType.FeatureService) as AcMapFeatureService;
                // Unlike GetConvertFactor, the path is not normalized here, so the caller must
                // pass a full resource identifier.
                MgResourceIdentifier resId = new MgResourceIdentifier(featureSource);
                MgSpatialContextReader spatialContextReader = featureService.GetSpatialContexts(resId, true);
                try
                {
                    MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
                    // Contexts are scanned in order. The first one whose WKT creates a coordinate
                    // system supplies both the unit code and the XY tolerance, and the break stops
                    // the scan.
                    while (spatialContextReader.ReadNext())
                    {
                        try
                        {
                            MgCoordinateSystem cs = csFactory.Create(spatialContextReader.CoordinateSystemWkt);
                            unitCode = cs.GetUnitCode();
                            unitLength = spatialContextReader.XYTolerance;
                            break;
                        }
                        catch (Exception)
                        {
                            // This exception is caused by passing in an invalid wkt string.
                        }
                    }
                }
                finally
                {
                    spatialContextReader.Close();
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Each known code maps to a matching length and area pair, for example 8 to kilometers and
        /// square_kilometers. Code 1001 pairs degrees with square meters, and unknown codes fall
        /// back to feet.
        /// </summary>
        internal static void GetUnitTypesFromUnitCode(int unitCode, out LengthUnitType sourceLinearUnitType, out AreaUnitType sourceAreaUnitType)
        {
            switch (unitCode)
            {
                case 19:
                    sourceLinearUnitType = LengthUnitType.millimeters;
                    sourceAreaUnitType = AreaUnitType.square_millimeters;
                    break;
                case 7:
                    sourceLinearUnitType = LengthUnitType.centimeters;
                    sourceAreaUnitType = AreaUnitType.square_centimeters;
                    break;
                case 3:
                    sourceLinearUnitType = LengthUnitType.inches;
                    sourceAreaUnitType = AreaUnitType.square_inches;
                    break;
                case 2:
                    sourceLinearUnitType = LengthUnitType.feet;
                    sourceAreaUnitType = AreaUnitType.square_feet;
                    break;
                case 1:
                    sourceLinearUnitType = LengthUnitType.meters;
                    sourceAreaUnitType = AreaUnitType.square_meters;
                    break;
                case 9:
                    sourceLinearUnitType = LengthUnitType.yards;
                    sourceAreaUnitType = AreaUnitType.square_yards;
                    break;
                case 8:
                    sourceLinearUnitType = LengthUnitType.kilometers;
                    sourceAreaUnitType = AreaUnitType.square_kilometers;
                    break;
                case 11:
                    sourceLinearUnitType = LengthUnitType.miles;
                    sourceAreaUnitType = AreaUnitType.square_miles;
                    break;
                case 1001:
                    sourceLinearUnitType = LengthUnitType.degrees;
                    sourceAreaUnitType = AreaUnitType.square_meters;
                    break;
                default:
                    // Default is feet
                    sourceLinearUnitType = LengthUnitType.feet;
                    sourceAreaUnitType = AreaUnitType.square_feet;
                    break;
            }
        }

        internal static bool ValidateOutputFileName(string outputFileName, bool showMessageBox)
        {
            MgResourceService resourceService = AcMapServiceFactory.GetService(AcMapServiceType.ResourceService) as MgResourceService;
            StringCollection resContentCollection = new StringCollection();
            MgResourceIdentifier path = new MgResourceIdentifier("Library://");

            // The resource list is read first, then the content of each listed resource is fetched
            // with one call per feature source.
            MgByteReader str = resourceService.EnumerateResources(path, 0, "FeatureSource");
            XmlDocument xmlDoc = new XmlDocument();
            // Clearing the resolver stops the XML loader from fetching external resources
            // referenced by the documents.
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(str.ToString());
            StringCollection resCollection = new StringCollection();
            XmlNodeList xmlNode = xmlDoc.SelectNodes("//ResourceId");
            foreach (XmlNode xNode in xmlNode)
            {
                resCollection.Add(xNode.InnerText);
            }
            foreach (string resString in resCollection)
            {
                MgResourceIdentifier resId = new MgResourceIdentifier(resString);
                str = resourceService.GetResourceContent(resId);
                xmlDoc = new XmlDocument();
                xmlDoc.XmlResolver = null;
                xmlDoc.LoadXml(str.ToString());
                XmlNodeList xmlEntries = xmlDoc.SelectNodes("//Value");
                foreach (XmlNode xEntry in xmlEntries)
                {
                    resContentCollection.Add(xEntry.InnerText);
                }
            }
            // A match returns false. The warning box appears only when showMessageBox is true, so
            // callers can validate silently.
            if (resContentCollection.Contains(outputFileName))
            {
                if (showMessageBox)
                {
                    System.Windows.Forms.MessageBox.Show(Autodesk.Gis.Map.Workflow.Resource.LocalizedStrings.GetString("SameNameExist"), Autodesk.Gis.Map.Workflow.Resource.LocalizedStrings.GetString("SameNameExistTitle"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                }
                return false;
            }
            return true;
        }

        /// <summary>
        /// Setting Handled to true blocks the key. Digits and a single decimal point pass, and
        /// top-row keys are blocked while Shift is held. A sign is allowed only right after a
        /// trailing e or E, and only one e or E is allowed. Alt combinations and Tab pass, and
        /// every other key is blocked.
        /// </summary>
        internal static void ToleranceTextBox_KeyDown(object sender, KeyEventArgs e)
        {
            TextBox tb = sender as TextBox;
            if ((e.Key >= Key.NumPad0 && e.Key <= Key.NumPad9) || e.Key == Key.Decimal)
            {
                if (tb.Text.Contains(".") && e.Key == Key.Decimal)
                {
                    e.Handled = true;
                }
                else
                {
                    e.Handled = false;
                }
            }
            else if ((e.Key >= Key.D0 && e.Key <= Key.D9) || e.Key == Key.OemPeriod)
            {
                if (e.KeyboardDevice.Modifiers != ModifierKeys.Shift)
                {
                    if (tb.Text.Contains(".") && e.Key == Key.OemPeriod)
                    {
                        e.Handled = true;
                    }
                    else
                    {
                        e.Handled = false;
                    }
                }
                else
                {
                    e.Handled = true;
                }
            }
            else if (e.Key == Key.OemMinus || e.Key == Key.Subtract)
            {
                // For example, "1.5e" accepts '-' to give "1.5e-", while "1.5" rejects it. Any '-'
                // already in the text also blocks a second one, so a leading minus is never
                // accepted.
                if (tb.Text.Contains("-")||(!tb.Text.EndsWith("e")&&!tb.Text.EndsWith("E")))
                {
                    e.Handled = true;
                }
                else
                {
                    e.Handled = false;
                }
            }
            else if (e.Key == Key.OemPlus || e.Key == Key.Add)
            {
                if (tb.Text.Contains("+") || (!tb.Text.EndsWith("e") && !tb.Text.EndsWith("E")))
                {
                    e.Handled = true;
                }
                else
                {
                    e.Handled = false;
                }
            }
            else if (e.Key == Key.E)
            {
                // Only one exponent marker is allowed, whatever its case.
                if (tb.Text.Contains("e") || tb.Text.Contains("E"))
                {
                    e.Handled = true;
                }
                else
                {
                    e.Handled = false;
                }
            }
            else if(e.KeyboardDevice.Modifiers == ModifierKeys.Alt || e.Key == Key.Tab)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// This catches insertions that the key filter cannot see, such as pastes. Only the first
        /// change is examined.
        /// </summary>
        internal static void ToleranceTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            TextBox tb = sender as TextBox;
            TextChange[] tc = new TextChange[e.Changes.Count];
            e.Changes.CopyTo(tc, 0);
            int offset = tc[0].Offset;
            if (tc[0].AddedLength > 0)
            {
                double num=0;
                if (!double.TryParse(tb.Text,out num))
                {
                    // Text that fails to parse is kept only when it ends in a sign or an exponent
                    // marker, as an exponent still being typed, and does not start with e or E.
                    // For example, "12x" loses "x", while "1.5e" stays.
                    if(!tb.Text.EndsWith("-") && !tb.Text.EndsWith("+") && !tb.Text.EndsWith("e") && !tb.Text.EndsWith("E") 
                        || tb.Text.StartsWith("e") || tb.Text.StartsWith("E"))
                    {
                        // Removing AddedLength characters at the change offset restores the text
                        // as it was before the insertion. The caret then goes back to where the
                        // insertion began.
                        tb.Text = tb.Text.Remove(offset, tc[0].AddedLength);
                        tb.Select(offset, 0);
                    }
                }
            }
        }

        /// <summary>
        /// The error dialog uses localized title, instruction and content text, shows a single OK
        /// button, and can also be dismissed by cancelling.
        /// </summary>
        internal static void ShowInvalidValueDlg()
        {
            TaskDialog dlg = new TaskDialog();
            dlg.WindowTitle = LocalizedStrings.GetString("InvalidValueDlgWindowTitle");
            dlg.MainIcon = TaskDialogIcon.Error;
            dlg.MainInstruction = LocalizedStrings.GetString("InvalidValueDlgMainInstruction");
            dlg.ContentText = LocalizedStrings.GetString("InvalidValueDlgContentText");
            dlg.AllowDialogCancellation = true;
            dlg.CommonButtons = TaskDialogCommonButtons.OK;
            dlg.Show();
        }
    }
}
