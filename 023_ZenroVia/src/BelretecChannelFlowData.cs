/*
 * Holds five double measurements of a channel flow segment, named for square feet, feet, Manning's
 * n, foot per foot and feet, and compares instances by value. The values are stored exactly as
 * passed, without unit conversion or range checks, so zero, negative or NaN inputs are kept.
 * Equality and hashing both cover all five fields.
 */
using System;

namespace ZenroVia
{
    public class BelretecChannelFlowData
    {
        private double m_AreaSqFeet = 0;
        private double m_FlowLengthFeet = 0;
        private double m_ManningsN = 0;
        private double m_SlopeFootPerFoot = 0;
        private double m_WetPerimeterFeet = 0;
        
        /// <summary>
        /// Leaves every measurement at zero.
        /// </summary>
        public BelretecChannelFlowData() {}

        /// <summary>
        /// Properties can change any field afterward, and that also changes the Equals and
        /// GetHashCode results for this instance.
        /// </summary>
        public BelretecChannelFlowData(double AreaSqFeet,
                                double FlowLengthFeet,
                                double ManningsN,
                                double SlopeFootPerFoot,
                                double WetPerimeterFeet)
        {
            m_AreaSqFeet = AreaSqFeet;
            m_FlowLengthFeet = FlowLengthFeet;
            m_ManningsN = ManningsN;
            m_SlopeFootPerFoot = SlopeFootPerFoot;
            m_WetPerimeterFeet = WetPerimeterFeet;
        }
        public double AreaSqFeet
        {
            get { return m_AreaSqFeet; }
            set { m_AreaSqFeet = value; }
        }

        public double FlowLengthFeet
        {
            get { return m_FlowLengthFeet; }
            set { m_FlowLengthFeet = value; }
        }

        public double ManningsN
        {
            get { return m_ManningsN; }
            set { m_ManningsN = value; }
        }

        public double SlopeFootPerFoot
        {
            get { return m_SlopeFootPerFoot;}
            set { m_SlopeFootPerFoot = value; }
        }

        public double WetPerimeterFeet
        {
            get { return m_WetPerimeterFeet; }
            set { m_WetPerimeterFeet = value; }
        }

        public override bool Equals(object obj)
        {
            // A null argument or an object of any other type compares unequal.
            BelretecChannelFlowData other = obj as BelretecChannelFlowData;
            if (other == null)
                return false;

            // double.Equals, unlike ==, treats two NaN values as equal, so two instances that both
            // hold NaN in a field still match on that field.
            if (m_AreaSqFeet.Equals(other.m_AreaSqFeet) == false)
                return false;
            else if (m_FlowLengthFeet.Equals(other.m_FlowLengthFeet) == false)
                return false;
            else if (m_ManningsN.Equals(other.m_ManningsN) == false)
                return false;
            else if (m_SlopeFootPerFoot.Equals(other.m_SlopeFootPerFoot) == false)
                return false;
            else if (m_WetPerimeterFeet.Equals(other.m_WetPerimeterFeet) == false)
                return false;
            return true;
        }

        public override int GetHashCode()
        {
            // Summing the five hashes keeps equal instances hashing alike, and any reordering of
            // the same values across fields gives the same sum.
            return this.m_AreaSqFeet.GetHashCode() +
                this.m_FlowLengthFeet.GetHashCode() +
                this.m_ManningsN.GetHashCode() +
                this.m_SlopeFootPerFoot.GetHashCode() +
                this.m_WetPerimeterFeet.GetHashCode();
        }
    }
}
