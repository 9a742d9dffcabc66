/*
 * Describes one shallow concentrated flow segment by its length in feet, surface type and slope,
 * and compares instances by value. Equals checks length, surface type and slope in that order and
 * stops at the first mismatch, and GetHashCode sums the three field hashes so Equal instances hash
 * alike.
 */
using System;

namespace ZenroVia
{
    public class BelretecShallowConcentratedFlowData
    {
        /// <summary>
        /// Surface types run from 0 to 7 with no gaps, and kPaved is 0, so it is also the default.
        /// </summary>
        public enum eSurfaceType
        {
            kPaved = 0,
            kUnpaved = 1,
            kGrassedWaterway = 2,
            kNearlyBare = 3,
            kCultivatedStraightRows = 4,
            kShortGrassPasture = 5,
            kWoodland = 6,
            kForest_HeavyLitter = 7
        }

        private double m_FlowLengthFeet = 0;
        private eSurfaceType m_kSurfaceType = eSurfaceType.kPaved;
        private double m_SlopeFootPerFoot = 0;

        /// <summary>
        /// Leaves length and slope at zero and the surface at kPaved.
        /// </summary>
        public BelretecShallowConcentratedFlowData() {}

        public BelretecShallowConcentratedFlowData(double FlowLengthFeet,
                                            eSurfaceType kSurfaceType,
                                            double SlopeFootPerFoot)
        {
            m_FlowLengthFeet = FlowLengthFeet;
            m_kSurfaceType = kSurfaceType;
            m_SlopeFootPerFoot = SlopeFootPerFoot; 
        }

        public double FlowLengthFeet
        {
            get { return m_FlowLengthFeet;}
            set { m_FlowLengthFeet = value; }
        }

        public eSurfaceType SurfaceType
        {
            get { return m_kSurfaceType;}
            set { m_kSurfaceType = value; }
        }

        public double SlopeFootPerFoot
        {
            get { return m_SlopeFootPerFoot;}
            set { m_SlopeFootPerFoot = value; }
        }

        public override bool Equals(object obj)
        {
            // Null or any other type compares unequal.
            BelretecShallowConcentratedFlowData other = obj as BelretecShallowConcentratedFlowData;
            if (other == null)
                return false;
            
            // Length and slope use double.Equals, which counts NaN as equal to NaN.
            if (m_FlowLengthFeet.Equals(other.m_FlowLengthFeet) == false)
                return false;
            else if (m_kSurfaceType.Equals(other.m_kSurfaceType) == false)
                return false;
            else if (m_SlopeFootPerFoot.Equals(other.m_SlopeFootPerFoot) == false)
                return false;
            return true;
            
        }

        public override int GetHashCode()
        {
            // The surface type contributes the hash of its underlying int value, for example 6 for
            // kWoodland.
            return this.m_FlowLengthFeet.GetHashCode() +
                this.m_kSurfaceType.GetHashCode() +
                this.m_SlopeFootPerFoot.GetHashCode();
        }
    }
}
