/*
 * Supplies the SHP provider's connection settings to a connect activity. The provider name is
 * constant, and PluginControl creates the settings control lazily. FileName and FileNameBind read
 * and write through that control only after it has been created. Until then they return empty or
 * null and ignore assignments, so callers must request PluginControl before setting them. The
 * parameter dictionary is always null, and SetFocus reacts only to the default-file-location
 * property.
 */
using System.Windows;
using System.Windows.Controls;
using System.Collections;
using System.Workflow.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    #region SHPConnectionParametersPlugin

    ///------------------------------------------------------------

    /// <summary>
    /// SHPConnectionParametersPlugin
    /// </summary>
    internal class SHPConnectionParametersPlugin : IConnectionParametersPlugin
    {
        #region Variables

        SHPConnectionParametersControl m_control = null;
        ConnectToFdoDataStore m_connectActivity = null;

        #endregion

        #region Constructors

        public SHPConnectionParametersPlugin()
        {
            // Both fields start null; the control stays absent until PluginControl is first read.
            m_control = null;
            m_connectActivity = null;
        }

        #endregion

        #region Properties

        public string ProviderName
        {
            // A constant provider identifier, shared by every instance.
            get { return "OSGeo.SHP.3.6"; }
        }

        public string ConnectionName
        {
            get { return string.Empty; }
        }

        public Control PluginControl
        {
            get
            {
                // Created once with this plugin passed in; later reads return the same control.
                if (null == m_control)
                    m_control = new SHPConnectionParametersControl(this);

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
                // The file name lives in the control, so before it exists the getter returns an
                // empty string.
                if (null != m_control)
                {
                    return m_control.SourceFileName;
                }
                return string.Empty;
            }
            set
            {
                // Assignments made before the control exists are not kept anywhere.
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
                // Forwarded the same way as FileName, giving null until the control exists.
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
            // SHP connections rely on the file location instead of a dictionary, so the getter
            // returns null and assignments are ignored.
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
            // Focus moves to the file editor only for "DefaultFileLocation", and only once the
            // control exists; other names and early calls do nothing.
            if (null != m_control && "DefaultFileLocation" == propertyName)
                m_control.FileNameEditor.Focus();
        }
        ///------------------------------------------------------------

        #endregion

    }//end of class SHPConnectionParametersPlugin

    ///------------------------------------------------------------
    #endregion
}
