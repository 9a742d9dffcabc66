using System.Windows.Controls;
using System.Collections;
using System.Collections.Generic;
using System.Drawing.Design;
using System.Workflow.ComponentModel;
using System.Workflow.Activities;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// RDBMS plugin interface
    /// </summary>
    /// <remarks>
    /// RDBMS plugin provider has to implement this interface for info displaying purpose, user
    /// can develop UI for his own provider, and custom plugin interface to handle the connect/
    /// disconnect automation.
    /// </remarks>
    internal interface IConnectionParametersPlugin
    {
        /// <summary>
        /// Members a connection plugin supplies so a connect step can be filled in and focused.
        /// </summary>
        string ProviderName { get; }
        string ConnectionName { get; }
        Control PluginControl { get;  }
        /// <summary>
        /// FileName and FileNameBind are separate, so a literal file name or a workflow binding can
        /// be given.
        /// </summary>
        string FileName { get; set; }
        ActivityBind FileNameBind { get; set; }
        /// <summary>
        /// Parameters are an untyped dictionary, so keys and value types are left to each provider.
        /// </summary>
        IDictionary ConnectionParameters { get; set; }
        ConnectToFdoDataStore ConnectActivity { get; set; }
        /// <summary>
        /// The argument names the property whose editor should receive focus.
        /// </summary>
        void SetFocus(string propertyName);
    }
}
