/*
 * Exposes a generic provider's data-connect plugin through the connection-parameters plugin
 * interface. The constructor looks up the plugin by provider name, and the properties then forward
 * to it. ConnectionParameters reads the plugin's stage-two dictionary when the plugin connects in
 * two stages, and its single-stage dictionary otherwise. The settings control is created on first
 * use. File name, binding, connection name and focus requests have no effect here.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Collections;
using Autodesk.Gis.Map.DataConnect.UI;
using System.Workflow.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    #region GenericConnectionParametersPlugin

    ///------------------------------------------------------------

    /// <summary>
    /// GenericConnectionParametersPlugin
    /// </summary>
    internal class GenericConnectionParametersPlugin : IConnectionParametersPlugin
    {
        #region Variables

        string m_providerName;
        BaseDataConnectPlugin m_DataConnectPlugin;
        GenericConnectionParametersControl m_control = null;
        ConnectToFdoDataStore m_connectActivity = null;
        /// <summary>
        /// Starts as an empty table and is replaced by the plugin's dictionary on every read of
        /// ConnectionParameters.
        /// </summary>
        Hashtable m_connectHashtable;

        #endregion

        #region Constructors

        /// <summary>
        /// Any failure to find a data-connect plugin is traced, leaving DataConnectPlugin null.
        /// ConnectionParameters then throws on access.
        /// </summary>
        public GenericConnectionParametersPlugin(string providerName)
        {
            m_providerName = providerName;
            m_connectHashtable = new Hashtable();
            try
            {
                IDataConnectPlugin pPlugin = DataConnectionPluginFactory.Instance.GetConnectionPlugin(providerName);
                // The `as` cast gives null, not an exception, when the plugin is not a
                // BaseDataConnectPlugin. So DataConnectPlugin can be null even when the lookup
                // succeeds.
                m_DataConnectPlugin = pPlugin as BaseDataConnectPlugin;
            }
            catch (Exception e)
            {
                // The exception text is written to the trace output, so construction never fails because
                // of the plugin lookup.
                System.Diagnostics.Trace.WriteLine(e.ToString());
            }
        }

        #endregion

        #region Properties

        public BaseDataConnectPlugin DataConnectPlugin
        {
            get { return m_DataConnectPlugin; }
        }

        public string ProviderName
        {
            get { return m_providerName; }
        }

        public string ConnectionName
        {
            // A generic provider offers no connection name, so callers always get an empty string.
            get { return string.Empty; }
        }

        public Control PluginControl
        {
            get
            {
                // The control is built once, with this plugin passed to it, and later reads return
                // the same instance.
                if (null == m_control)
                    m_control = new GenericConnectionParametersControl(this);

                return m_control;
            }
        }

        //------------------------------------------------------------

        /// <summary>
        /// ConnectActivity
        /// </summary>
        public ConnectToFdoDataStore ConnectActivity
        {
            get { return m_connectActivity; }
            set { m_connectActivity = value; }
        }

        //------------------------------------------------------------

        /// <summary>
        /// ConnectionParameters
        /// </summary>
        public IDictionary ConnectionParameters
        {
            get
            {
                // The explicit cast requires the plugin's dictionary to be a Hashtable or null;
                // any other IDictionary type makes the getter throw InvalidCastException.
                if (m_DataConnectPlugin.TwoStageConnect)
                {
                    m_connectHashtable = (Hashtable)m_DataConnectPlugin.ConnectionParametersStageTwo;
                }
                else
                {
                    m_connectHashtable = (Hashtable)m_DataConnectPlugin.ConnectionParameters;
                }
                return m_connectHashtable;
            }
            // Assigned values are discarded, so the parameters always come from the data-connect
            // plugin.
            set { }
        }

        //------------------------------------------------------------

        #endregion

        #region IConnectionParametersPlugin Members

        public void SetFocus(string propertyName)
        {
        }

        /// <summary>
        /// A generic provider has no file to bind: the getters return constants and the setters
        /// ignore their value.
        /// </summary>
        public ActivityBind FileNameBind
        {
            get { return null; }
            set { }
        }

        public string FileName
        {
            get { return string.Empty; }
            set { }
        }

        #endregion

    }//end of class GenericConnectionParametersPlugin

    ///------------------------------------------------------------
    #endregion
}
