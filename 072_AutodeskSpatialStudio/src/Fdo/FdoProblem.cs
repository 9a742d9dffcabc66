namespace Autodesk.Spatial.Studio.Fdo
{
    //********************************
    // Problem object definition
    //********************************

    public class FdoProblem
    {
        // Problem finalized stuffs what go wrong
        public enum ProblemCode
        {
            /// <summary>
            /// The trailing comments are sample fragments showing the syntax that produces each
            /// problem code.
            /// </summary>
            NoCollections = 0,			// {}
            NoGeometricConditions = 1,	// ST_PointOnSurface ( x_FacilityCafe, GeomFromText('POINT(10 10)'))
            NoGroupedNot = 2,			// not (a>b)
            MissingProperty = 3,		// Property is not in map class	
            NoFunctionOnLeft = 4,		// @C=a
            DataOnRight = 5,			// a.b.c.fwef
            NoFunctions = 6,			// AVG()
            NoGeometricValues = 7,		// GeomFromText('POINT(10 10)') = 3
            BadUnaryMinus = 8,			// -ST_POINT(10 20)
            UserVariable = 9			// Use of user variable name $$USR_FENCE_POLY$$
        };

        // Data storage
        ProblemCode m_problem;	
        string m_fragment;		

        // Constructor
        public FdoProblem(ProblemCode problem, string fragment)
        {
            // Fragment holds the piece of text the problem refers to, so a report can point at it.
            m_problem = problem;
            m_fragment = fragment;
        }
        public ProblemCode Code { get { return m_problem; } }
        public string Fragment { get { return m_fragment; } }
    }
}
