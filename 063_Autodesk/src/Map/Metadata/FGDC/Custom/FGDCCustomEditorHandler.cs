namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    using System;
    using System.Windows.Forms;
    using Autodesk.Map.Metadata;
    using Autodesk.Map.Metadata.Common;
    using Autodesk.Map.Metadata.Common.UI;


    /// <summary>
    /// Implement IDataGridViewCustomEditingHandler interface
    /// </summary>
    public class FGDCCustomEditorHandler : IDataGridViewCustomEditingHandler
    {
        private string _elementName;
        private IDataGridViewCustomEditingHandler _handler;
        /// <summary>
        /// Construct editor handler
        /// </summary>
        /// <param name="elementName">The data metadata element name to be edited</param>
        public FGDCCustomEditorHandler(string elementName)
        {
            _elementName = elementName;

        }
        #region IDataGridViewCustomEditingHandler Members

        /// <summary>
        /// Has data changed
        /// </summary>
        public bool ValueChanged
        {
            get
            {
                if (this._handler == null)
                    return false;
                return this._handler.ValueChanged;
            }
        }
        /// <summary>
        /// Resulted value
        /// </summary>
        public DataGridViewCustomEditingValue ReturnValue
        {
            get
            {
                // With no active editor, the result is an empty string paired with null.
                if (this._handler == null)
                    return new DataGridViewCustomEditingValue("", null);
                return this._handler.ReturnValue;
            }
        }
        /// <summary>
        /// Ending edit event
        /// </summary>
        public event EventHandler EditEnd;
        /// <summary>
        /// Start edit event
        /// </summary>
        public event EventHandler EditStart;
        #region IDataGridViewCustomEditingHandler Members

        /// <summary>
        /// Start editing the "Value" of a data structure element that contains a set of sub-elements
        /// </summary>
        /// <param name="editingControl"></param>
        /// <param name="editValue"></param>
        /// <param name="ndx"></param>
        public void StartEdit(DataGridViewCustomEditingControl editingControl, DataGridViewCustomEditingValue editValue, int ndx)
        {
            // Reset so that an element name with no matching editor leaves ValueChanged false and
            // ReturnValue empty, rather than reporting the previous editor's result.
            this._handler = null;
            // Create editing instance
            if (string.Compare(_elementName, "timeinfo", true) == 0)
            {
                _handler = new FGDCTimeinfoEditor();
            }
            else if (string.Compare(this._elementName, "horizsys", true) == 0)
            {
                this._handler = new FGDCHorizontalEditor();
            }
            else if (string.Compare(this._elementName, "spdoinfo", true) == 0)
            {
                this._handler = new FGDCSpatialDataOrganizationInfoEditor();
            }
            else if (string.Compare(this._elementName, "attrdomv", true) == 0)
            {
                this._handler = new FGDCAttributeDomainValuesEditor();
            }
            else if (string.Compare(this._elementName, "stdorder", true) == 0)
            {
                this._handler = new FGDCStandardOrderProcessEditor();
            }
            // Watch end edit event
            if (this._handler != null)
            {
                // Subscribed before StartEdit, so an end raised while the editor is starting still
                // reaches OnEditEnd.
                this._handler.EditEnd += new EventHandler(OnEditEnd);

                // Raise start event before the editor's dialog opens
                if (EditStart != null)
                    EditStart(this, new EventArgs());
                this._handler.StartEdit(editingControl, editValue, ndx);
            }
        }
        #endregion
        
        /// <summary>
        /// Editor closed: raise edit end back to external caller
        /// </summary>
        /// <param name="sender">The event sender</param>
        /// <param name="e">The argument associated with the event</param>
        private void OnEditEnd(object sender, EventArgs e)
        {
            // Raise edit end
            if (EditEnd != null)
                EditEnd(sender, e);
        }
       
        #endregion
    }
}
