/*
 * Stores three unsigned integer condition values, set at construction or through the properties,
 * and compares instances by value. Equals checks the three fields in a fixed order and stops at
 * the first difference, while GetHashCode adds the three field hashes, so equal instances always
 * hash alike.
 */
using System;

namespace ZenroVia
{
    public class BelretecAntecedentWetnessConditionAdjustment
    {
        private uint m_Condition1 = 0;
        private uint m_Condition2 = 0;
        private uint m_Condition3 = 0;
        
        /// <summary>
        /// All three values stay at zero until they are set.
        /// </summary>
        public BelretecAntecedentWetnessConditionAdjustment() { }

        public BelretecAntecedentWetnessConditionAdjustment(uint Condition1,
                                                    uint Condition2,
                                                    uint Condition3)
        {
            m_Condition1 = Condition1;
            m_Condition2 = Condition2;
            m_Condition3 = Condition3;
        }

        public uint Condition1
        {
            get {   return m_Condition1; }
            set { m_Condition1 = value; }
            
        }
        public uint Condition2
        {
            get {   return m_Condition2; }
            set { m_Condition2 = value; }
        }
        public uint Condition3
        {
            get {   return m_Condition3; }
            set { m_Condition3 = value; }
        }

        public override bool Equals(object obj)
        {
            // A non-matching type or null returns false.
            BelretecAntecedentWetnessConditionAdjustment other = obj as BelretecAntecedentWetnessConditionAdjustment;
            if (other == null)
                return false;
            
            if (m_Condition1.Equals(other.m_Condition1) == false)
                return false;
            else if (m_Condition2.Equals(other.m_Condition2) == false)
                return false;
            else if (m_Condition3.Equals(other.m_Condition3) == false)
                return false;
            return true;
        }

        public override int GetHashCode()
        {
            // Addition ignores order, so instances holding the same numbers in different slots,
            // such as 1, 2, 3 and 3, 2, 1, share a hash yet are not Equal.
            return  this.m_Condition1.GetHashCode() +
                    this.m_Condition2.GetHashCode() +
                    this.m_Condition3.GetHashCode();
        }
    }
}
