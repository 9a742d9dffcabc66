/*
 * Copies survey settings between objects and builds wrapper objects around survey domain objects.
 * The static UpdateFromTo overloads on LandXmlUpdater copy each property that the source does not
 * report as null onto the target. ObjectUpdater uses reflection to pick the overload that matches
 * the runtime types of its two arguments. ObjectGenerator looks up a wrapper type for a domain
 * object's exact runtime type in one of two static tables, one for UI wrappers and one for
 * import/export wrappers, and invokes the wrapper constructor whose parameters match the call's
 * arguments. FactoryObjectGenerator hands out one lazily created ObjectGenerator and one
 * ObjectUpdater, shared by all its instances.
 */
using System;
using System.Text;
using System.Collections;

namespace Autodesk.Gis.Map.Survey.Extension
{
    public abstract partial class LandXmlUpdater
    {
        /// <summary>
        /// Merges unit settings into target. Each of the fourteen properties is copied only when
        /// source.IsNull reports it as set, so anything unset on the source leaves the target's
        /// value as it was. For example, a source with only LinearUnit set changes just
        /// target.LinearUnit. A null source fails with a NullReferenceException on the first IsNull
        /// call.
        /// </summary>
        public static void UpdateFromTo(SurveyUnits source, SurveyUnits target)
        {
            if (!source.IsNull("WidthUnit")) target.WidthUnit = source.WidthUnit;
            if (!source.IsNull("VolumeUnit")) target.VolumeUnit = source.VolumeUnit;
            if (!source.IsNull("VelocityUnit")) target.VelocityUnit = source.VelocityUnit;
            if (!source.IsNull("TemperatureUnit")) target.TemperatureUnit = source.TemperatureUnit;
            if (!source.IsNull("PressureUnit")) target.PressureUnit = source.PressureUnit;
            if (!source.IsNull("LinearUnit")) target.LinearUnit = source.LinearUnit;
            if (!source.IsNull("LatLongAngularUnit")) target.LatLongAngularUnit = source.LatLongAngularUnit;
            if (!source.IsNull("HeightUnit")) target.HeightUnit = source.HeightUnit;
            if (!source.IsNull("FlowUnit")) target.FlowUnit = source.FlowUnit;
            if (!source.IsNull("ElevationUnit")) target.ElevationUnit = source.ElevationUnit;
            if (!source.IsNull("DirectionUnit")) target.DirectionUnit = source.DirectionUnit;
            if (!source.IsNull("DiameterUnit")) target.DiameterUnit = source.DiameterUnit;
            if (!source.IsNull("AreaUnit")) target.AreaUnit = source.AreaUnit;
            if (!source.IsNull("AngularUnit")) target.AngularUnit = source.AngularUnit;
            
        }
        /// <summary>
        /// Applies the same merge rule to instrument details across eighteen properties, covering
        /// strings such as Model and SerialNumber as well as numeric settings such as
        /// EdmAccuracyPPM and RefractionCoefficient. Properties the source reports as null are left
        /// untouched on the target.
        /// </summary>
        public static void UpdateFromTo(SurveyInstrumentDetails source, SurveyInstrumentDetails target)
        {
            if (!source.IsNull("ZenithAnglePrecision")) target.ZenithAnglePrecision = source.ZenithAnglePrecision;
            if (!source.IsNull("VerticalCollimation")) target.VerticalCollimation = source.VerticalCollimation;
            if (!source.IsNull("StadiaFactor")) target.StadiaFactor = source.StadiaFactor;
            if (!source.IsNull("OriginalId")) target.OriginalId = source.OriginalId;
            if (!source.IsNull("SerialNumber")) target.SerialNumber = source.SerialNumber;
            if (!source.IsNull("RefractiveIndex")) target.RefractiveIndex = source.RefractiveIndex;
            if (!source.IsNull("Model")) target.Model = source.Model;
            if (!source.IsNull("Manufacturer")) target.Manufacturer = source.Manufacturer;
            if (!source.IsNull("HorizontalCollimation")) target.HorizontalCollimation = source.HorizontalCollimation;
            if (!source.IsNull("HorizontalAnglePrecision")) target.HorizontalAnglePrecision = source.HorizontalAnglePrecision;
            if (!source.IsNull("EdmVerticalOffset")) target.EdmVerticalOffset = source.EdmVerticalOffset;
            if (!source.IsNull("EdmAccuracyPPM")) target.EdmAccuracyPPM = source.EdmAccuracyPPM;
            if (!source.IsNull("EdmAccuracyConstant")) target.EdmAccuracyConstant = source.EdmAccuracyConstant;
            if (!source.IsNull("CarrierWavelength")) target.CarrierWavelength = source.CarrierWavelength;
            if (!source.IsNull("RefractionCoefficient")) target.RefractionCoefficient = source.RefractionCoefficient;
            if (!source.IsNull("ApplyRefractionCoefficient")) target.ApplyRefractionCoefficient = source.ApplyRefractionCoefficient;
            if (!source.IsNull("Sphericity")) target.Sphericity = source.Sphericity;
            if (!source.IsNull("PrismEccentricity")) target.PrismEccentricity = source.PrismEccentricity;
        }       
    }

    // To implement Utility Interfaces
    internal sealed class ObjectUpdater :
          Autodesk.Gis.Map.Survey.ImportExport.Utils.IObjectUpdater
    {
        public ObjectUpdater() { }
        /// <summary>
        /// Dispatches to a static UpdateFromTo on LandXmlUpdater chosen by the runtime types of
        /// source and target, so callers that hold only object references still reach the typed
        /// overload. Both arguments must be non-null and must resolve to an overload; otherwise an
        /// exception carrying the localized ExcFcInvalidParameters message is thrown.
        /// </summary>
        public void UpdateFromTo(object source, object target)
        {
            if (source != null && target != null)
            {
                // GetMethod searches public and non-public static methods for a parameter list
                // that fits the two runtime types. A pair of SurveyUnits objects resolves to the
                // SurveyUnits overload. A SurveyUnits source with a SurveyInstrumentDetails target
                // finds nothing and leaves m null.
                System.Reflection.MethodInfo m =
                  typeof(Autodesk.Gis.Map.Survey.Extension.LandXmlUpdater).GetMethod("UpdateFromTo", 
                       System.Reflection.BindingFlags.NonPublic |
                       System.Reflection.BindingFlags.Public |
                       System.Reflection.BindingFlags.Static,
                       null, new Type[] { source.GetType(), target.GetType() }, null);
                if (m != null)
                {
                    // The method is static, so the instance argument is null. An exception thrown
                    // inside the chosen overload reaches the caller wrapped in a
                    // TargetInvocationException.
                    m.Invoke(null, new Object[] { source, target });
                }
                else
                    throw new System.Exception(
                     Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcFcInvalidParameters")
                      );
            } else
                throw new System.Exception(
                   Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcFcInvalidParameters")
                  );
        }
    }

    /// <summary>
    /// Creates UI and import/export wrappers for survey domain objects through reflection. Lookups
    /// use the object's exact runtime type as the Hashtable key, so an instance of a class derived
    /// from a mapped type is not matched and the methods return null.
    /// </summary>
    internal sealed class ObjectGenerator :
          Autodesk.Gis.Map.Survey.UI.Utils.IUiExposeObjectCreator,
          Autodesk.Gis.Map.Survey.ImportExport.Utils.IImportExportObjectCreator
    {
        /// <summary>
        /// Both tables map each domain type to its wrapper type. They are filled once in the static
        /// constructor and only read afterwards, and each holds the same eleven domain types as
        /// keys.
        /// </summary>
        private static Hashtable uiTypes, ioTypes;
        public ObjectGenerator() { }
        static ObjectGenerator()
        {
            // Hashtable.Add throws on a duplicate key, so listing a domain type twice in either
            // table would make the type initializer fail and leave ObjectGenerator unusable.
            uiTypes = new Hashtable();
            ioTypes = new Hashtable();
            uiTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyGPSAntennaDetails),
                         typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyGPSAntennaDetailsExp));
            uiTypes.Add(typeof(Autodesk.Gis.Map.Survey.Survey),
                         typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyExp));
            uiTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyPoint),
                         typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyPointExp));
            uiTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyFieldNote),
                         typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyFieldNoteExp));
            uiTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyGPSReceiverDetails),
                         typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyGPSReceiverDetailsExp));
            uiTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyProject),
                         typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyProjectExp));
            uiTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyInstrumentDetails),
                         typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyInstrumentDetailsExp));
            uiTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyUnits),
                         typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyUnitsExp));
            uiTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyCoordinateSystem),
                         typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyCoordinateSystemExp));
            uiTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyPointGroup),
                         typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyPointGroupExp));
            uiTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyApplication),
                         typeof(Autodesk.Gis.Map.Survey.UI.Utils.SurveyApplicationExp));
            ioTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyGPSAntennaDetails),
                         typeof(Autodesk.Gis.Map.Survey.ImportExport.SurveyGPSAntennaDetailsIo));
            ioTypes.Add(typeof(Autodesk.Gis.Map.Survey.Survey),
                         typeof(Autodesk.Gis.Map.Survey.ImportExport.SurveyIo));
            ioTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyPoint),
                         typeof(Autodesk.Gis.Map.Survey.ImportExport.SurveyPointIo));
            ioTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyFieldNote),
                         typeof(Autodesk.Gis.Map.Survey.ImportExport.SurveyFieldNoteIo));
            ioTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyGPSReceiverDetails),
                         typeof(Autodesk.Gis.Map.Survey.ImportExport.SurveyGPSReceiverDetailsIo));
            ioTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyProject),
                         typeof(Autodesk.Gis.Map.Survey.ImportExport.SurveyProjectIo));
            ioTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyInstrumentDetails),
                         typeof(Autodesk.Gis.Map.Survey.ImportExport.SurveyInstrumentDetailsIo));
            ioTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyUnits),
                         typeof(Autodesk.Gis.Map.Survey.ImportExport.SurveyUnitsIo));
            ioTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyCoordinateSystem),
                         typeof(Autodesk.Gis.Map.Survey.ImportExport.SurveyCoordinateSystemIo));
            ioTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyPointGroup),
                         typeof(Autodesk.Gis.Map.Survey.ImportExport.SurveyPointGroupIo));
            ioTypes.Add(typeof(Autodesk.Gis.Map.Survey.SurveyApplication),
                         typeof(Autodesk.Gis.Map.Survey.ImportExport.SurveyApplicationIo));
        }

        /// <summary>
        /// Returns null when obj is null, when its type has no UI mapping, or when the wrapper has
        /// no public constructor taking a single object parameter. For example, a SurveyPoint
        /// yields new SurveyPointExp(point).
        /// </summary>
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyBaseExp GenerateUiObject(object obj)
        {
            System.Reflection.ConstructorInfo ci = null;
            if (obj != null)
            {
                // The Hashtable indexer returns null for a missing key, and the as cast passes
                // that null through to the t != null check.
                Type t = uiTypes[obj.GetType()] as System.Type;
                if (t != null)
                {
                    ci = t.GetConstructor(new Type[] { typeof(Object) });
                }
            }

            // The as cast turns a constructed object that is not a SurveyBaseExp into null, so the
            // caller receives null rather than an InvalidCastException.
            return ci != null ?
                   ci.Invoke(new Object[] { obj })
                      as Autodesk.Gis.Map.Survey.UI.Utils.SurveyBaseExp : null;
        }

       /// <summary>
       /// Performs the same lookup against ioTypes and wraps obj with the single-argument
       /// constructor, so a SurveyUnits object becomes a SurveyUnitsIo, or null if that type has no
       /// such constructor or the result is not a SurveyIoObject.
       /// </summary>
       public Autodesk.Gis.Map.Survey.ImportExport.SurveyIoObject GenerateIoObject(object obj)
        {
            System.Reflection.ConstructorInfo ci = null;
            if (obj != null)
            {
                Type t = ioTypes[obj.GetType()] as System.Type;
                if (t != null)
                {
                    ci = t.GetConstructor(new Type[] { typeof(Object) });
                }
            }

            return ci != null ?
                   ci.Invoke(new Object[] { obj })
                      as Autodesk.Gis.Map.Survey.ImportExport.SurveyIoObject : null;
        }

        /// <summary>
        /// Looks for an (object, bool) constructor and forwards readOnly to it. A mapped wrapper
        /// that lacks this constructor makes the method return null rather than fall back to the
        /// single-argument form.
        /// </summary>
        public Autodesk.Gis.Map.Survey.ImportExport.SurveyIoObject GenerateIoObject(object obj, bool readOnly)
        {
            System.Reflection.ConstructorInfo ci = null;
            if (obj != null)
            {
                Type t = ioTypes[obj.GetType()] as System.Type;
                if (t != null)
                {
                    ci = t.GetConstructor(new Type[] { typeof(Object), typeof(bool) });
                }
            }

            return ci != null ?
                   ci.Invoke(new Object[] { obj,  readOnly})
                      as Autodesk.Gis.Map.Survey.ImportExport.SurveyIoObject : null;
        }

        // <to use coordinates converter>
        public Autodesk.Gis.Map.Survey.ImportExport.SurveyIoObject GenerateIoObject(Object obj, Autodesk.Gis.Map.Survey.ImportExport.ICoordUnitsConverter converter, bool readOnly)
        {
            // Selects the (object, ICoordUnitsConverter, bool) constructor and passes converter
            // and readOnly through unchanged; a null converter is handed to the constructor as
            // given.
            System.Reflection.ConstructorInfo ci = null;
            if (obj != null)
            {
                Type t = ioTypes[obj.GetType()] as System.Type;
                if (t != null)
                {
                    ci = t.GetConstructor(new Type[] { typeof(Object),
                            typeof(Autodesk.Gis.Map.Survey.ImportExport.ICoordUnitsConverter), typeof(bool) }
                    );
                }
            }
            return ci != null ?
                   ci.Invoke(new Object[] { obj, converter, readOnly})
                      as Autodesk.Gis.Map.Survey.ImportExport.SurveyIoObject : null;
        }

        /// <summary>
        /// This is the two-argument converter variant. Across all GenerateIoObject overloads, obj
        /// maps to the same wrapper type, and only the constructor signature being searched
        /// differs, so each wrapper class must declare every signature its callers use.
        /// </summary>
        public Autodesk.Gis.Map.Survey.ImportExport.SurveyIoObject GenerateIoObject(Object obj, 
             Autodesk.Gis.Map.Survey.ImportExport.ICoordUnitsConverter converter)
        {
            System.Reflection.ConstructorInfo ci = null;
            if (obj != null)
            {
                Type t = ioTypes[obj.GetType()] as System.Type;
                if (t != null)
                {
                    ci = t.GetConstructor(new Type[] { typeof(Object),
                            typeof(Autodesk.Gis.Map.Survey.ImportExport.ICoordUnitsConverter) }
                    );
                }
            }
            return ci != null ?
                   ci.Invoke(new Object[] { obj, converter})
                      as Autodesk.Gis.Map.Survey.ImportExport.SurveyIoObject : null;
        }
    }

    public sealed class FactoryObjectGenerator :
     Autodesk.Gis.Map.Survey.ImportExport.Utils.IFactoryBaseObjectGenerator
    {
        /// <summary>
        /// Both fields are static, so once created they are shared by every FactoryObjectGenerator
        /// instance.
        /// </summary>
        static object Builder = null;
        static Autodesk.Gis.Map.Survey.ImportExport.Utils.IObjectUpdater Updater = null;

        public FactoryObjectGenerator() { }

        /// <summary>
        /// Creates the ObjectGenerator on first read and returns it typed as object. A caller must
        /// cast it to IUiExposeObjectCreator or IImportExportObjectCreator, both of which it
        /// implements, before it can generate wrappers.
        /// </summary>
        public object ObjectGenerator
        {
            get
            {
                if (Builder == null)
                    Builder = new Autodesk.Gis.Map.Survey.Extension.ObjectGenerator();
                return Builder;
            }
        }

        /// <summary>
        /// Created on first read in the same way as the generator. The returned updater is the
        /// reflection-based dispatcher defined above, typed as the IObjectUpdater interface.
        /// </summary>
        public Autodesk.Gis.Map.Survey.ImportExport.Utils.IObjectUpdater ObjectUpdater
        {
            get
            {
                if (Updater == null)
                    Updater = new Autodesk.Gis.Map.Survey.Extension.ObjectUpdater();
                return Updater;
            }
        }
    }
}
