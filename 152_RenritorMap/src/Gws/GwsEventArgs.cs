using System;
using Renritor.Graphic;

namespace Renritor.Map.Gws
{
    #region Support Class Gws Event Args

    /// <summary>
    /// GWS Event arguments.
    /// </summary>
    public class GwsEventArgs : EventArgs
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="T:GwsEventArgs"/> class.
        /// </summary>
        internal GwsEventArgs()
        {
        }

        #endregion
    }

    /// <summary>
    /// GWS Layer source event arguments.
    /// </summary>
    public class GwsLayerSourceEventArgs : GwsEventArgs
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="T:GwsLayerSourceEventArgs"/> class.
        /// </summary>
        internal GwsLayerSourceEventArgs(string layerSourceName)
        {
            _layerSourceName = layerSourceName;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets the name of the layer source.
        /// </summary>
        /// <value>The name of the layer source.</value>
        public string LayerSourceName
        {
            get { return _layerSourceName; }
        }

        #endregion

        #region Fields

        private string _layerSourceName;

        #endregion
    }

    /// <summary>
    /// GWS Feature source event arguments.
    /// </summary>
    public class GwsFeatureSourceEventArgs : GwsEventArgs
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="T:GwsFeatureSourceEventArgs"/> class.
        /// </summary>
        /// <param name="fsName">The name of the feature source.</param>
        internal GwsFeatureSourceEventArgs(string fsName)
        {
            _featureSourceName = fsName;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets the name of the feature source.
        /// </summary>
        /// <value>The name of the feature source.</value>
        public string FeatureSourceName
        {
            get { return _featureSourceName; }
        }

        #endregion

        #region Fields

        private string _featureSourceName;

        #endregion
    }

    /// <summary>
    /// GWS Feature event arguments.
    /// </summary>
    public class GwsFeatureEventArgs : GwsEventArgs
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="T:GwsFeatureEventArgs"/> class.
        /// </summary>
        /// <param name="eventName">The name of the event.</param>
        /// <param name="document">The name of the document.</param>
        /// <param name="className">The class name.</param>
        /// <param name="layerName">The layer name.</param>
        /// <param name="connectionInfo">The GwsDataStoreConnection instance, contains the connection information.</param>
        /// <param name="fid">The feature identifier.</param>
        /// <param name="geometry">The geometry of the feature.</param>
        /// <param name="properties">The properties of the feature.</param>
        internal GwsFeatureEventArgs
        (
        string eventName,
        string document,
        string className,
        string layerName,
        GwsDataStoreConnection connectionInfo,
        long fid,
        Geometry geometry,
        System.Collections.Generic.IDictionary<string, object> properties
        )
        {
            _eventName = eventName;
            _document = document;
            _className = className;
            _layerName = layerName;
            _connectionInfo = connectionInfo;
            _fid = fid;
            _geometry = geometry;
            _properties = properties;
        }

        internal GwsFeatureEventArgs()
        {
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the event name.
        /// </summary>
        /// <value>The event name.</value>
        public string EventName
        {
            get { return _eventName; }
            set { _eventName = value; }
        }

        /// <summary>
        /// Gets or sets the name of the document.
        /// </summary>
        /// <value>The name of the document.</value>
        public string Document
        {
            get { return _document; }
            set { _document = value; }
        }

        /// <summary>
        /// Gets or sets the name of the feature class.
        /// </summary>
        /// <value>The name of the class.</value>
        public string FeatureClass
        {
            get { return _className; }
            set { _className = value; }
        }
        
        /// <summary>
        /// Gets or sets the name of the feature class as it is defined in the Layer element of the layer source.
        /// </summary>
        /// <value>The name of the layer.</value>
        public string LayerName
        {
            get { return _layerName; }
            set { _layerName = value; }
        }

        /// <summary>
        /// Gets or sets the connection info.
        /// </summary>
        /// <value>The connection info.</value>
        public GwsDataStoreConnection ConnectionInfo
        {
            get { return _connectionInfo; }
            set { _connectionInfo = value; }
        }

        /// <summary>
        /// Gets or sets the feature id (fid).
        /// </summary>
        /// <value>The fid.</value>
        public long Fid
        {
            get { return _fid; }
            set { _fid = value; }
        }

        /// <summary>
        /// Gets or sets the geometry.
        /// </summary>
        /// <value>The geometry.</value>
        public Geometry Geometry
        {
            get { return _geometry; }
            set { _geometry = value; }
        }

        /// <summary>
        /// Gets or sets the feature properties.
        /// </summary>
        /// <value>The properties.</value>
        public System.Collections.Generic.IDictionary<string, object> FeatureProperties
        {
            get { return _properties; }
            set { _properties = value; }
        }

        #endregion

        #region Fields

        private string _eventName;
        private string _document;
        private string _className;
        private string _layerName;
        private GwsDataStoreConnection _connectionInfo;
        private long _fid;
        private Geometry _geometry;
        private System.Collections.Generic.IDictionary<string, object> _properties;

        #endregion
    }

    /// <summary>
    /// GWS long transaction event arguments.
    /// </summary>
    public class GwsLongTransactionEventArgs : GwsEventArgs
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="T:GwsLongTransactionEventArgs"/> class.
        /// </summary>
        internal GwsLongTransactionEventArgs(string featureSource, string longTransaction)
        {
            _featureSource = featureSource;
            _longTransaction = longTransaction;
        }

        internal GwsLongTransactionEventArgs()
        {
        }

        #endregion
    
        #region Properties

        /// <summary>
        /// Gets or sets the feature source.
        /// </summary>
        /// <value>The feature source.</value>
        public string FeatureSource
        {
            get { return _featureSource; }
            set { _featureSource = value; }
        }

        /// <summary>
        /// Gets or sets the long transaction.
        /// </summary>
        /// <value>The long transaction.</value>
        public string LongTransaction
        {
            get { return _longTransaction; }
            set { _longTransaction = value; }
        }

        #endregion

        #region Fields

        private string _featureSource;
        private string _longTransaction;

        #endregion
    }

  public class GwsRegeneratingFeaturesEventArgs : GwsEventArgs
  {
    #region Member Variables

    private readonly GwsDataStoreConnection _DataStoreConnection;

    private readonly System.Collections.Generic.ICollection<long> _Fids;

    #endregion

    #region Constructors

    internal GwsRegeneratingFeaturesEventArgs(GwsDataStoreConnection dataStoreConnection, System.Collections.Generic.ICollection<long> fids)
    {
      if (null == dataStoreConnection)
        throw new ArgumentNullException("dataStoreConnection");
      if (null == fids)
        throw new ArgumentNullException("fids");

      _DataStoreConnection = dataStoreConnection;
      _Fids = fids;
    }

    #endregion

    #region Properties

    public GwsDataStoreConnection DataStoreConnection { get { return _DataStoreConnection; } }

    public System.Collections.Generic.ICollection<long> Fids { get { return _Fids; } }

    #endregion
  }

    #endregion
}
