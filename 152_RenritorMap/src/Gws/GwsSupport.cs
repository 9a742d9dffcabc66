using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Renritor.Map.Gws
{
    /// <summary>
    /// The GWS spatial mask.
    /// </summary>
    /// <remarks>
    /// The SpatialMask contains a member that can be explicitly defined, in which case SDO_Relate
    /// will be used.
    /// </remarks>
    public class GwsSpatialMask
    {
        /// <summary>
        /// The spatial operation
        /// </summary>
        public enum SpatialOperation
        {
            EnvelopeIntersects = 10,
            Inside = 9,
            CoveredBy = 8,
            Within = 7,
            Touches = 6,
            Overlaps = 5,
            Intersects = 4,
            Disjoint = 2,
            Crosses = 1,
            Contains = 0,
            Equals = 3
        }

        SpatialOperation _operation;
        bool _useSdoRelate;
        Dictionary<string, string> _spatialRelateFromTbDictionary;

        /// <summary>
        /// Gets or sets the spatial operation.
        /// </summary>
        /// <value>The operation.</value>
        public SpatialOperation Operation
        {
            get { return _operation; }
            set { _operation = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the SDO_Relate function should be used for this query.
        /// </summary>
        /// <value><see langword="true"/> if [use SDO relate]; otherwise, <see langword="false"/>.</value>
        public bool UseSdoRelate
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get { return _useSdoRelate; }
            [param: MarshalAs(UnmanagedType.U1)]
            set { _useSdoRelate = value; }
        }

        /// <summary>
        /// Gets or sets a <see cref="Dictionary{TKey,TValue}"/> containing the information 
        /// which spatial mask should be used for which class.
        /// </summary>
        /// <value>The spatial relate dictionary.</value>
        public Dictionary<string, string> SpatialRelateFromTBDictionary
        {
            get { return _spatialRelateFromTbDictionary; }
            set { _spatialRelateFromTbDictionary = value; }
        }

        /// <summary>
        /// Converts the <see cref="SpatialOperation"/> to FDO spatial operations.
        /// </summary>
        /// <returns></returns>
        public FdoSpatialOperation ToFdoSpatialOperations()
        {
         FdoSpatialOperation ret;

            switch (Operation)
            {
                case GwsSpatialMask.SpatialOperation.Contains:
                    ret = FdoSpatialOperation.Contains;
                    break;

                case GwsSpatialMask.SpatialOperation.Crosses:
                    ret = FdoSpatialOperation.Crosses;
                    break;

                case GwsSpatialMask.SpatialOperation.Disjoint:
                    ret = FdoSpatialOperation.Disjoint;
                    break;

                case GwsSpatialMask.SpatialOperation.Equals:
                    ret = FdoSpatialOperation.Equals;
                    break;

                case GwsSpatialMask.SpatialOperation.Intersects:
                    ret = FdoSpatialOperation.Intersects;
                    break;

                case GwsSpatialMask.SpatialOperation.Overlaps:
                    ret = FdoSpatialOperation.Overlaps;
                    break;

                case GwsSpatialMask.SpatialOperation.Touches:
                    ret = FdoSpatialOperation.Touches;
                    break;

                case GwsSpatialMask.SpatialOperation.CoveredBy:
                    ret = FdoSpatialOperation.CoveredBy;
                    break;

                case GwsSpatialMask.SpatialOperation.Inside:
                    ret = FdoSpatialOperation.Inside;
                    break;

                case GwsSpatialMask.SpatialOperation.EnvelopeIntersects:
                    ret = FdoSpatialOperation.EnvelopeIntersects;
                    break;

                default:
                    ret = FdoSpatialOperation.EnvelopeIntersects;
                    break;
            }

            return ret;
        }

        /// <summary>
        /// Gets the spatial relate string for the specified feature class name.
        /// </summary>
        /// <param name="featureClassName">Name of the feature class.</param>
        /// <returns></returns>
        public string GetSpatialRelateString(string featureClassName)
        {
            string ret;
            string filterString = null;

            if (_useSdoRelate)
            {
                if (_spatialRelateFromTbDictionary.TryGetValue(featureClassName, out filterString))
                {
                    ret = filterString;
                }
                else if (_spatialRelateFromTbDictionary.TryGetValue("GlobalSpatialMask", out filterString))
                {
                    ret = filterString;
                }
                else
                {
                    ret = "";
                }
            }
            else
            {
                ret = "SDO_FILTER";
            }

            return ret;
        }

        #region Constructors

        internal GwsSpatialMask(SpatialOperation operation)
        {
            _operation = operation;
        }

        internal GwsSpatialMask()
        {
            _operation = SpatialOperation.EnvelopeIntersects;
            _useSdoRelate = false;
            _spatialRelateFromTbDictionary = new Dictionary<string, string>();
        }

        #endregion
    }

    /// <summary>
    /// Event arguments for the DestinationCsChanged event.
    /// </summary>
    public class GwsDestinationCsChangedEventArgs : GwsEventArgs
    {
        #region Fields
        string _oldCs;
        string _newCs;
        #endregion

        #region Constructor
        internal GwsDestinationCsChangedEventArgs(
          string oldCs,
          string newCs
          )
        {
            _oldCs = oldCs;
            _newCs = newCs;
        }
        #endregion

        #region Properties
        /// <summary>
        /// The name of the destination coordinate system before the change.
        /// </summary>
        public string OldCs { get { return _oldCs; } }

        /// <summary>
        /// The name of the destination coordinate system after the change.
        /// </summary>
        public string NewCs { get { return _newCs; } }
        #endregion
    }
}
