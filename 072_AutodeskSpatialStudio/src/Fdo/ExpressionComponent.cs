namespace Autodesk.Spatial.Studio.Fdo
{
    /// <summary>
    /// One operand step of a parsed expression: an optional operator, brackets and a sign around
    /// either a property name or a constant.
    /// </summary>
    public class ExpressionComponent		
    {
        string m_operator;      // Text of operator
        int m_openBrackets;     // Number of open brackets
        bool m_negative;		// If true then there is a unary minus before property name or constant
        string m_operand;       // Text of operand
        bool m_isConstant;      // Is true then Operand is a constant
        int m_closeBrackets;	// Number of close brackets
		
		/// <summary>
		/// A fresh component has no operator or operand (null) and no brackets; the first component
		/// of an expression usually keeps Operator null.
		/// </summary>
		public  ExpressionComponent()
		{
			Operator = null;
			OpenBrackets = 0;
			Negative = false;
			Operand = null;
			IsConstant = false;
			CloseBrackets = 0;
		}

		public string Operator
		{
			get {return m_operator;}
			set {m_operator = value;}
		}
		public int OpenBrackets
		{
			get {return m_openBrackets;}
			set {m_openBrackets = value;}
		}
		public bool Negative
		{
			get {return m_negative;}
			set {m_negative = value;}
		}
		public string Operand
		{
			get {return m_operand;}
			set {m_operand = value;}
		}
		public bool IsConstant
		{
			get {return m_isConstant;}
			set {m_isConstant = value;}
		}
		public int CloseBrackets
		{
			get {return m_closeBrackets;}
			set {m_closeBrackets = value;}
		}

	}
}
