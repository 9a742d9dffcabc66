// Stand-in for the civil add-on's drawing settings (Autodesk.Civil.Settings): drawing units and
// the ambient precisions. A new drawing is in feet with the add-on's default precisions.
using System;

namespace Autodesk.Civil
{
    public enum LinearUnitType { Millimeter = 0, Centimeter = 1, Meter = 2, Kilometer = 3, Decimeter = 4, Foot = 30, Inch = 31, Mile = 33, Yard = 34 }

    public enum AngleFormatType { DecimalDegree = 0, DecimalDegreeMinuteSecond = 2 }

    public enum ImperialToMetricConversionOptions { InternationalFoot = 0, UserDefinedFactor = 2 }
}

namespace Autodesk.Civil.Settings
{
    public enum DrawingUnitType { Feet = 1 }

    public sealed class Property<T>
    {
        internal Property(T value) { Value = value; }

        public T Value { get; set; }
    }

    public sealed class SettingsRoot
    {
        internal SettingsRoot() { DrawingSettings = new SettingsDrawing(); }

        public SettingsDrawing DrawingSettings { get; private set; }
    }

    public sealed class SettingsDrawing
    {
        internal SettingsDrawing()
        {
            UnitZoneSettings = new SettingsUnitZone();
            AmbientSettings = new SettingsAmbient();
            ObjectLayerSettings = new SettingsObjectLayers();
        }

        public SettingsObjectLayers ObjectLayerSettings { get; private set; }

        public SettingsUnitZone UnitZoneSettings { get; private set; }

        public SettingsAmbient AmbientSettings { get; private set; }
    }

    public enum SettingsObjectLayerType { Alignment = 0 }

    public sealed class SettingsObjectLayer
    {
        internal SettingsObjectLayer() { }

        /// <summary>New objects of the kind go on this layer; the stand-in's default is layer 0.</summary>
        public string LayerName { get; } = "0";
    }

    public sealed class SettingsObjectLayers
    {
        private readonly System.Collections.Generic.Dictionary<SettingsObjectLayerType, SettingsObjectLayer> layers = new System.Collections.Generic.Dictionary<SettingsObjectLayerType, SettingsObjectLayer>();

        public SettingsObjectLayer GetObjectLayerSetting(SettingsObjectLayerType settingsType)
        {
            SettingsObjectLayer layer;
            if (!layers.TryGetValue(settingsType, out layer))
                layers[settingsType] = layer = new SettingsObjectLayer();
            return layer;
        }
    }

    public sealed class SettingsUnitZone
    {
        /// <summary>
        /// The drawing units and the imperial-to-metric conversion are fixed, read-only values in
        /// this stub; in the add-on these settings are Property objects whose Value can be read and
        /// set, so code that changes the drawing's units has nothing to set here.
        /// </summary>
        public DrawingUnitType DrawingUnits { get; } = DrawingUnitType.Feet;

        public ImperialToMetricConversionOptions ImperialToMetricConversion { get; } = ImperialToMetricConversionOptions.InternationalFoot;
    }

    public sealed class SettingsAmbient
    {
        public class SettingsUnitlessNumber
        {
            internal SettingsUnitlessNumber(int precision) { Precision = new Property<int>(precision); }

            public Property<int> Precision { get; private set; }
        }

        public sealed class SettingsDistance : SettingsUnitlessNumber
        {
            internal SettingsDistance(int precision) : base(precision) { }

            public Property<LinearUnitType> Unit { get; } = new Property<LinearUnitType>(LinearUnitType.Foot);
        }

        public sealed class SettingsDirection : SettingsUnitlessNumber
        {
            internal SettingsDirection(int precision) : base(precision) { }

            public Property<AngleFormatType> Format { get; } = new Property<AngleFormatType>(AngleFormatType.DecimalDegree);
        }

        public SettingsUnitlessNumber Coordinate { get; } = new SettingsUnitlessNumber(3);
        public SettingsDistance Distance { get; } = new SettingsDistance(3);
        public SettingsDirection Direction { get; } = new SettingsDirection(4);
        public SettingsUnitlessNumber Angle { get; } = new SettingsUnitlessNumber(4);
        public SettingsUnitlessNumber Elevation { get; } = new SettingsUnitlessNumber(3);
        public SettingsUnitlessNumber Area { get; } = new SettingsUnitlessNumber(2);
        public SettingsUnitlessNumber Volume { get; } = new SettingsUnitlessNumber(2);
    }
}
