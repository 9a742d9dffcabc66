using System.Collections.Generic;
using Autodesk.AutoCAD.Colors;

namespace Autodesk.Gis.Map.PointCloud
{
    public enum StylizationType { StylizationTypeClassification, StylizationTypeElevation, StylizationTypeIntensity }

    /// <summary>One band of a point-cloud style: the points whose value lies from minValue to maxValue take its colour.</summary>
    public class StyleRule
    {
        public Color color;
        public double minValue;
        public double maxValue;
    }

    /// <summary>A point-cloud layer's style by one attribute: its whole range and its bands.</summary>
    public class Stylization
    {
        private readonly List<StyleRule> rules = new List<StyleRule>();

        public Stylization(StylizationType type, double min, double max)
        {
            Type = type;
            minValue = min;
            maxValue = max;
        }

        public StylizationType Type { get; private set; }
        public double minValue;
        public double maxValue;

        public uint RuleCount() { return (uint)rules.Count; }
        public StyleRule get_Rule(uint index) { return index < rules.Count ? rules[(int)index] : null; }
        public void AppendRule(StyleRule rule) { rules.Add(rule); }

        /// <summary>Bands of even width over the range, their colours running from one colour to another.</summary>
        internal static Stylization Ramp(StylizationType type, double min, double max, int count, System.Drawing.Color from, System.Drawing.Color to)
        {
            var style = new Stylization(type, min, max);
            for (int i = 0; i < count; i++)
            {
                double t = count == 1 ? 0 : (double)i / (count - 1);
                style.AppendRule(new StyleRule
                {
                    color = Color.FromRgb((byte)(from.R + (to.R - from.R) * t), (byte)(from.G + (to.G - from.G) * t), (byte)(from.B + (to.B - from.B) * t)),
                    minValue = min + (max - min) / count * i,
                    maxValue = i == count - 1 ? max : min + (max - min) / count * (i + 1),
                });
            }
            return style;
        }
    }
}
