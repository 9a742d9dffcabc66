/*
 * Supplies the SDF provider's connection settings to a connect activity. The provider name is
 * fixed, and the settings control is created on first read of PluginControl. FileName and
 * FileNameBind forward to that control only once it exists. Before then the getters return empty
 * or null and the setters drop their values, so PluginControl must be read first. No parameter
 * dictionary is produced, and the only focus target is the file editor.
 */
using System.Windows;
using System.Windows.Controls;
using System.Collections;
using System.Workflow.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    #region SDFConnectionParametersPlugin

    ///------------------------------------------------------------

    /// <summary>
    /// SDFConnectionParametersPlugin
    /// </summary>
    internal class SDFConnectionParametersPlugin : IConnectionParametersPlugin
    {
        #region Variables

        SDFConnectionParametersControl m_control = null;
        ConnectToFdoDataStore m_connectActivity = null;

        #endregion

        #region Constructors

        public SDFConnectionParametersPlugin()
        {
            // Both fields already default to null; the constructor keeps the plugin without a
            // control until one is requested.
            m_control = null;
            m_connectActivity = null;
        }

        #endregion

        #region Properties

        public string ProviderName
        {
            // A fixed provider identifier; it does not depend on any instance state.
            get { return "OSGeo.SDF.3.6"; }
        }

        public string ConnectionName
        {
            get { return string.Empty; }
        }

        public Control PluginControl
        {
            get
            {
                // Built once, with this plugin passed to it, and the same control is returned
                // afterwards.
                if (null == m_control)
                    m_control = new SDFConnectionParametersControl(this);

                return m_control;
            }
        }

        //------------------------------------------------------------

        /// <summary>
        /// FileName
        /// </summary>
        public string FileName
        {
            get
            {
                // The control holds the file name, so before it exists an empty string is
                // returned.
                if (null != m_control)
                {
                    return m_control.SourceFileName;
                }
                return string.Empty;
            }
            set
            {
                // Before the control exists, an assigned name is silently lost rather than stored.
                if (null != m_control)
                {
                    m_control.SourceFileName = value;
                }
            }

        }

        //------------------------------------------------------------

        /// <summary>
        /// FileNameBind
        /// </summary>
        public ActivityBind FileNameBind
        {
            get
            {
                // Same forwarding rule as FileName: null until the control has been created.
                if (null != m_control)
                {
                    return m_control.FileNameBind;
                }
                return null;
            }
            set
            {
                if (null != m_control)
                {
                    m_control.FileNameBind = value;
                }
            }
        }

        //------------------------------------------------------------

        /// <summary>
        /// ConnectionParameters
        /// </summary>
        public IDictionary ConnectionParameters
        {
            // SDF connections are described by the file name, not a dictionary; the getter always
            // returns null and the setter does nothing.
            get { return null; }
            set { }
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

        #endregion

        #region IConnectionParametersPlugin Members

        ///------------------------------------------------------------
        /// <summary>
        /// SetFocus
        /// </summary>
        public void SetFocus(string propertyName)
        {
            // Only the "File" property moves focus, and only after the control exists; other names
            // and early calls do nothing.
            if (null != m_control && "File" == propertyName)
                m_control.FileNameEditor.Focus();
        }
        ///------------------------------------------------------------

        #endregion

    }//end of class SDFConnectionParametersPlugin

    ///------------------------------------------------------------
    #endregion
}
