/*
 * Gathers the hydrologic values for one soil type, among them a curve number, runoff and Manning's
 * coefficients, impervious area percentages and a hydrologic soil group, and compares instances by
 * value across all seven fields. Values are stored as given, with no range checks on percentages
 * or coefficients. Equals stops at the first differing field, and GetHashCode sums the field
 * hashes so Equal instances hash alike.
 */
using System;

namespace ZenroVia
{
    /* This is the class that is created to contain hydrologic values per soil type */

    public class BelretecHydroProperties
    {
        /* enumeration of the supported HSG's */
        public enum eHydrologicalSoilGroups
        {
            /// <summary>
            /// Zero is the default for the soil group field, so an instance built without a group
            /// reports kNoHSG.
            /// </summary>
            kNoHSG = 0,
            kA = 1,
            kB = 2,
            kC = 3,
            kD = 4,
            /// <summary>
            /// kHSGCount has the value 5, one past kD.
            /// </summary>
            kHSGCount = 5
        }

        private double m_AntecedentWetnessConditions = 0;
        private uint m_CurveNumber = 0;
        private double m_ImperviousAreaPercent = 0;
        private eHydrologicalSoilGroups m_kHSG = eHydrologicalSoilGroups.kNoHSG;
        private double m_ManningsCoefficient = 0;
        private double m_RunoffCoefficient = 0;
        private double m_UnconnectedImperviousAreaPercent = 0;
        
        public BelretecHydroProperties() { }

        /// <summary>
        /// Parameter order differs from field order: RunoffCoefficient comes before
        /// ManningsCoefficient and the soil group before ImperviousAreaPercent. Positional calls
        /// must follow this list, because swapped doubles would compile without error.
        /// </summary>
        public BelretecHydroProperties(double AntecedentWetnessConditions,
                                uint CurveNumber,
                                double RunoffCoefficient,
                                double ManningsCoefficient,
                                eHydrologicalSoilGroups kHSG,
                                double ImperviousAreaPercent,
                                double UnconnectedImperviousAreaPercent)
        {
            m_AntecedentWetnessConditions = AntecedentWetnessConditions;
            m_CurveNumber = CurveNumber;
            m_ImperviousAreaPercent = ImperviousAreaPercent;
            m_kHSG = kHSG;
            m_ManningsCoefficient = ManningsCoefficient;
            m_RunoffCoefficient = RunoffCoefficient;
            m_UnconnectedImperviousAreaPercent = UnconnectedImperviousAreaPercent;
        }
        /// <summary>
        /// Every property is a plain read-write wrapper over its field with no validation.
        /// </summary>
        public double AntecedentWetnessConditions
        {
            get {return m_AntecedentWetnessConditions;}
            set {m_AntecedentWetnessConditions = value; }
        }
        /// <summary>
        /// CurveNumber is unsigned, so it cannot hold a negative value.
        /// </summary>
        public uint CurveNumber
        {
            get { return m_CurveNumber; }
            set  { m_CurveNumber = value;}
        }
        public double ImperviousAreaPercent
        {
            get {return m_ImperviousAreaPercent ;}
            set {m_ImperviousAreaPercent = value;}
        }
        /// <summary>
        /// Exposes the m_kHSG field under the name SoilGroup.
        /// </summary>
        public eHydrologicalSoilGroups SoilGroup
        {
            get {return m_kHSG;}
            set {m_kHSG = value;}
        }
        public double ManningsCoefficient
        {
            get {return m_ManningsCoefficient;}
            set {m_ManningsCoefficient = value;}
        }
        public double RunoffCoefficient
        {
            get {return m_RunoffCoefficient;}
            set {m_RunoffCoefficient = value;}
        }
        public double UnconnectedImperviousAreaPercent
        {
            get {return m_UnconnectedImperviousAreaPercent;}
            set {m_UnconnectedImperviousAreaPercent = value;}
        }

        public override bool Equals(object obj)
        {
            // A null or a foreign type is never equal to this instance.
            BelretecHydroProperties other = obj as BelretecHydroProperties;
            if (other == null)
                return false;

            // Doubles are compared with Equals, so NaN matches NaN, and the soil group is checked
            // last.
            if (m_AntecedentWetnessConditions.Equals(other.m_AntecedentWetnessConditions) == false)
                return false;
            else if (m_CurveNumber.Equals(other.m_CurveNumber) == false)
                return false;
            else if (m_ImperviousAreaPercent.Equals(other.m_ImperviousAreaPercent) == false)
                return false;
            else if (m_ManningsCoefficient.Equals(other.m_ManningsCoefficient) == false)
                return false;
            else if (m_RunoffCoefficient.Equals(other.m_RunoffCoefficient) == false)
                return false;
            else if (m_UnconnectedImperviousAreaPercent.Equals(other.m_UnconnectedImperviousAreaPercent) == false)
                return false;
            else if (m_kHSG.Equals(other.m_kHSG) == false)
                return false;
            return true;
        }

        public override int GetHashCode()
        {
            // The enum adds the hash of its underlying int value. Because addition is unordered,
            // different field combinations can give the same sum, which only slows lookups and
            // does not affect equality.
            return this.m_AntecedentWetnessConditions.GetHashCode() +
                    this.m_CurveNumber.GetHashCode() +
                    this.m_ImperviousAreaPercent.GetHashCode() +
                    this.m_ManningsCoefficient.GetHashCode() +
                    this.m_RunoffCoefficient.GetHashCode() +
                    this.m_UnconnectedImperviousAreaPercent.GetHashCode() +
                    this.m_kHSG.GetHashCode();
        }
    }
}
