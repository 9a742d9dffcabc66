using System.Collections.Generic;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// A spline defined by an ordered list of knots and an open or closed flag.
    /// </summary>
    public class VesperSpline
    {
        #region Attributes

        readonly List<VesperSplineKnot> _knots = new List<VesperSplineKnot>();

        #endregion

        #region Properties

        public bool IsClosed { get; set; }

        public IList<VesperSplineKnot> Knots
        {
            get { return _knots; }
        }

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="VesperSpline"/> class.
        /// </summary>
        public VesperSpline()
        {
            Initialize();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="VesperSpline"/> class.
        /// </summary>
        /// <param name="isClosed">if set to <c>true</c> [is closed].</param>
        public VesperSpline(bool isClosed)
        {
            // Initialize resets IsClosed to false, so the argument must be applied afterwards or
            // it would be overwritten.
            Initialize();

            IsClosed = isClosed;
        }

        #endregion

        private void Initialize()
        {
            IsClosed = false;
        }

        #region Clear

        /// <summary>
        /// Clears all internal data to a final state. If initialize is true, upon finishing, 
        /// Elements are reinitialized to their startup state. 
        /// </summary>
        public void Clear(bool initialize)
        {
            // Clear empties the knots; IsClosed is reset only when initialize is true.
            _knots.Clear();

            if (initialize)
            {
                Initialize();
            }
        }

        #endregion
    }
}
