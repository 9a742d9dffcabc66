/*
 * Defines the exception hierarchy for the plot API. Every type derives from the abstract
 * PltApiException, which derives from RenritorException, so callers can catch the whole family at
 * once or narrow to one branch. There are three branches: process errors (PlotProcessException and
 * PlotRenderingException), host-state errors under the abstract PlotRuntimeException, and data
 * errors under PlotDataInvalidException. Two types capture extra context at construction and
 * expose it through read-only properties: layer access failures keep a layer name and a
 * modification kind, and invalid map placeholders keep the parent plot, the draw index and a
 * configuration kind.
 */
using System;
using Renritor.Plot.Data;
using Exception=System.Exception;

namespace Renritor.Plot.Api
{
    #region PltApiException

    /// <summary>
    /// Abstract, so only the concrete subclasses below can be thrown; each of its three
    /// constructors forwards straight to RenritorException.
    /// </summary>
    public abstract class PltApiException : Renritor.Exception.RenritorException
    {
        /// <summary>
        /// Passes String.Empty as the message, so the text describing the failure lives only in the
        /// inner exception.
        /// </summary>
        public PltApiException(System.Exception innerException)
            : base(String.Empty, innerException)
        {
        }
        public PltApiException(string message)
            : base(message)
        {
        }
        public PltApiException()
            : base()
        {
        }
    }
    #endregion PltApiException

    #region PlotProcessException

    // Used to report an error when the plot dialog process is executing, plotting, and saving to a given destination after plotting.
    public class PlotProcessException : PltApiException
    {
        public PlotProcessException(System.Exception innerException)
            : base(innerException)
        {
        }
        public PlotProcessException(string message)
            : base(message)
        {
        }
        public PlotProcessException()
            : base()
        {
        }
    }

    /// <summary>
    /// Derives from PlotProcessException, so a catch for process failures also catches rendering
    /// failures; unlike its base it offers no inner-exception constructor.
    /// </summary>
    public class PlotRenderingException : PlotProcessException
    {
        public PlotRenderingException(string message)
            : base(message)
        {
        }
        public PlotRenderingException()
            : base()
        {
        }
    }

    #endregion PlotProcessException

    #region PlotRuntimeException
    /// <summary>
    /// Abstract middle layer for document lock, quiescence, application context and layer access
    /// failures; catching it handles all four together.
    /// </summary>
    public abstract class PlotRuntimeException : PltApiException
    {
        public PlotRuntimeException(System.Exception sysEx)
			: base(sysEx)
        {
        }
        public PlotRuntimeException(string message)
            : base(message)
        {
        }
        public PlotRuntimeException() : base() { }
    }
    #endregion PlotRuntimeException

    #region AutoCadLayerAccessException

    public class AutoCadLayerAccessException : PlotRuntimeException
    {
        private string _pLayerName;
        private QuadatorLayerModificationType _pLayerModType;

        /// <summary>
        /// A null name is rejected with ArgumentNullException, which propagates in place of the
        /// exception being built; an empty string is accepted.
        /// </summary>
        public AutoCadLayerAccessException(string layerName, QuadatorLayerModificationType layerModType)
            : base()
        {
            if (null == layerName)
            {
                throw new ArgumentNullException("layerName");
            }
            _pLayerName = layerName;
            _pLayerModType = layerModType;
        }
        /// <summary>
        /// Fills in Unknown and an empty name, so with either constructor LayerName is never null.
        /// </summary>
        public AutoCadLayerAccessException()
            : base()
        {
            _pLayerModType = QuadatorLayerModificationType.Unknown;
            _pLayerName = string.Empty;
        }
        #region Members
        /// <summary>
        /// Returns the AutoCad Layer Name
        /// </summary>
        /// 
        public string LayerName
        {
            get
            {
                return _pLayerName;
            }
        }
        /// <summary>
        /// Returns the Modification Type causing the exception
        /// </summary>
        public QuadatorLayerModificationType ModificationType
        {
            get
            {
                QuadatorLayerModificationType ret = _pLayerModType;
                return ret;
            }
        }
        #endregion Members
    }
    #endregion AutoCadLayerAccessException

    #region PltDataException
    public class PlotDataInvalidException : PltApiException
    {
        public PlotDataInvalidException(string message)
            : base(message)
        {
        }

        public PlotDataInvalidException()
            : base()
        {
        }
    }
    #endregion PltDataException

    #region MapPlaceHolderInvalidException

    /// <summary>
    /// Use this exception when you encounter an invalid IPlotMap data attribute
    /// </summary>
    public class MapPlaceHolderInvalidException : PlotDataInvalidException
    {
        /// <summary>
        /// Copied from the IPlotMap at construction; without a map the two numbers stay 0 and the
        /// name stays null.
        /// </summary>
        private InvalidMapPlaceHolderConfigType _pInvalidConfigType;
        private long _pPlotBaseFid;
        private long _pDrawOrderIndex;
        private string _mapName;

        /// <summary>
        /// Marked Obsolete, so callers get a compiler warning; it records no map context, leaving
        /// PlotBaseFid and DrawOrderIndex at 0 and PlotBaseName null.
        /// </summary>
        [Obsolete]
        public MapPlaceHolderInvalidException(string message)
            : base(message)
        {
            _pInvalidConfigType = InvalidMapPlaceHolderConfigType.Unknown;
        }
        #region Ctors

        /// <summary>
        /// Both map constructors call the parameterless base, so no message is passed on and the
        /// detail is available only through the properties below.
        /// </summary>
        public MapPlaceHolderInvalidException(IPlotMap plotMap, InvalidMapPlaceHolderConfigType invalidConfigType)
        {
            InitFromIPlotMap(plotMap, invalidConfigType);
        }
        public MapPlaceHolderInvalidException(IPlotMap plotMap)
        {
            InitFromIPlotMap(plotMap, InvalidMapPlaceHolderConfigType.Unknown);
        }
        public MapPlaceHolderInvalidException()
            : base()
        {
            _pInvalidConfigType = InvalidMapPlaceHolderConfigType.Unknown;
        }
        #endregion Ctors
        #region Members
        /// <summary>
        /// Returns the Fid of this map's parent plot
        /// </summary>
        public long PlotBaseFid
        {
            get
            {
                long ret = _pPlotBaseFid;
                return ret;
            }
        }
        /// <summary>
        /// Returns the name of this map's parent plot
        /// </summary>
        public string PlotBaseName
        {
            get
            {
                // _mapName holds the parent plot's Name as read in InitFromIPlotMap, not a name
                // belonging to the map itself.
                string ret = _mapName;
                return ret;
            }
        }
        /// <summary>
        /// Returns the curent index of this map within the DrawOrder collection of its parent plot
        /// </summary>
        public long DrawOrderIndex
        {
            get
            {
                long ret = _pDrawOrderIndex;
                return ret;
            }
        }
        /// <summary>
        /// Returns the type of configuration error that caused this exception.
        /// </summary>
        public InvalidMapPlaceHolderConfigType InvalidConfigType
        {
            get
            {
                InvalidMapPlaceHolderConfigType ret = _pInvalidConfigType;
                return ret;
            }

        }
        #endregion Members

        /// <summary>
        /// Reads the parent plot through two interface casts, its feature FID through IPlotEntity
        /// and its name through IPlotLibraryItem, so the parent must implement both or the cast
        /// throws InvalidCastException.
        /// </summary>
        private void InitFromIPlotMap(IPlotMap plotMap, InvalidMapPlaceHolderConfigType invalidConfigTypeArg)
        {
            IPlotBase parent = null;
            // The null check runs before any dereference, so a null map surfaces from the
            // constructor as ArgumentNullException rather than NullReferenceException.
            if (null == plotMap)
            {
                throw new ArgumentNullException("plotMap");
            }

            parent = plotMap.Parent;
            _pPlotBaseFid = ((IPlotEntity)parent).Feature.FID;
            _mapName = ((IPlotLibraryItem)parent).Name;
            _pDrawOrderIndex = plotMap.DrawIndex;
            // Example: a map at DrawIndex 3 under a plot with feature FID 1024 and name "Sheet A"
            // gives PlotBaseFid 1024, DrawOrderIndex 3 and PlotBaseName "Sheet A".
            _pInvalidConfigType = invalidConfigTypeArg;
        }
    }
    #endregion MapPlaceHolderInvalidException

    #region DocumentNotLockableException
    public class DocumentNotLockableException : PlotRuntimeException
    {
        public DocumentNotLockableException(string message)
            : base(message)
        {
        }
        public DocumentNotLockableException()
        {
        }
    }
    #endregion DocumentNotLockableException

    #region ApplicationNotQuiescentException
    /// <summary>
    /// Like the other PlotRuntimeException subclasses that follow it, this one carries a message
    /// only and has no inner-exception form.
    /// </summary>
    public class ApplicationNotQuiescentException : PlotRuntimeException
    {
        public ApplicationNotQuiescentException(string message)
            : base(message)
        {
        }
        public ApplicationNotQuiescentException()
        {
        }
    }
    #endregion ApplicationNotQuiescentException

    #region NotInApplicationContextException
    public class NotInApplicationContextException : PlotRuntimeException
    {
        public NotInApplicationContextException(string message)
            : base(message)
        {
        }
        public NotInApplicationContextException()
        {
        }
    }
    #endregion NotInApplicationContextException
}
