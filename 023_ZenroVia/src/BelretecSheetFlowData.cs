/*
 * Holds the four inputs of one sheet flow segment as plain doubles that callers read and write
 * through properties; nothing is checked or derived here, so zero, negative or NaN values pass
 * through unchanged.
 */
using System;

namespace ZenroVia
{
    /// <summary>
    /// Mutable holder for one sheet flow segment; every value defaults to zero.
    /// </summary>
    public class BelretecSheetFlowData
    {
        private double m_FlowLengthFeet = 0;
        private double m_ManningsN = 0;
        private double m_RainfallInches2Yr24Hr = 0;
        private double m_SlopeFootPerFoot = 0;

        /// <summary>
        /// Leaves all four values at zero, so a caller must set each property before the object
        /// describes a real segment.
        /// </summary>
        public BelretecSheetFlowData() {}

        /// <summary>
        /// Copies the arguments as given; because all four are doubles, swapping two of them at a
        /// call site still compiles.
        /// </summary>
        public BelretecSheetFlowData(double FlowLengthFeet,
                              double ManningsN,
                              double RainfallInches2Yr24Hr,
                              double SlopeFootPerFoot)
        {
            m_FlowLengthFeet = FlowLengthFeet;
            m_ManningsN = ManningsN;
            m_RainfallInches2Yr24Hr = RainfallInches2Yr24Hr;
            m_SlopeFootPerFoot = SlopeFootPerFoot;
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

        public double RainfallInches2Yr24Hr
        {
            get { return m_RainfallInches2Yr24Hr; }
            set { m_RainfallInches2Yr24Hr = value; }
        }

        public double SlopeFootPerFoot
        {
            get { return m_SlopeFootPerFoot; }
            set { m_SlopeFootPerFoot = value; }
        }
    }
}
