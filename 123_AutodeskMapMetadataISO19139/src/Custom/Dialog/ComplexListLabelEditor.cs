/*
 * Edits a complex-typed XML schema element in a grid cell, with a popup list of earlier entries
 * stored per element name through HistoryHelper. StartEdit with index 0 shows the popup when
 * history exists, and otherwise goes straight to a BaseEditor; index 1 always opens the
 * BaseEditor. Popup actions either hide the popup and start the BaseEditor (new, edit), change the
 * history (delete), or end editing at once with a value rebuilt from history (double-click). When
 * the BaseEditor finishes, OnEditEnd strips empty elements, records an entry made of the display
 * text, "&&" and the element's outer XML, then raises EditEnd. The list box is always refilled in
 * history order, so a list position and a history position refer to the same entry.
 */
using System;
using System.Xml.Schema;
using System.Xml;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common.Xml;

namespace Autodesk.Map.Metadata.ISO19139.Custom.Dialog
{
    /// <summary>
    /// Control that displays a XML element (xml schema type complextype) in a textbox with a popup list of previous entries.
    /// </summary>
    public class ComplexListLabelEditor : IDataGridViewCustomEditingHandler
    {
        //History capacity. 
        private static int _historyCapacity = 10;


        /// <summary>
        /// Hosts _popupListLabel, which is assigned as its popup control in the constructor.
        /// </summary>
        private PopupWindow _popupWindow;
        private PopupListLabelEditControl _popupListLabel;

        /// <summary>
        /// Inner editor, created anew on each StartEdit; the popup's new and edit actions reuse it,
        /// and OnEditEnd reads its result.
        /// </summary>
        private IDataGridViewCustomEditingHandler _handler;
        private DataGridViewCustomEditingControl _editingControl;
        private DataGridViewCustomEditingValue _editValue;
        /// <summary>
        /// Selected list position, shared by selection change, double-click, edit and delete; it
        /// indexes both the list box and the stored history list.
        /// </summary>
        private int _index;
        private XmlSchemaElement _editingElement;

        /// <summary>
        /// Set only by OnItemDoubleClick, and reported by ValueChanged when the inner editor
        /// reports no change.
        /// </summary>
        private bool _valueChanged = false;

        #region Constructor

        /// <summary>
        /// Wires the list control's events to this editor's handlers and fills the list from the
        /// history stored under the element's name.
        /// </summary>
        public ComplexListLabelEditor(XmlSchemaElement editingElement)
        {
            _editingElement = editingElement;
            _popupWindow = new PopupWindow();
            _popupListLabel = new PopupListLabelEditControl();

            _popupWindow.PopupControl = _popupListLabel;
            _popupListLabel.ItemNew += this.OnNewItem;
            _popupListLabel.ItemDelete += new EventHandler(OnDeleteItem);
            _popupListLabel.ItemEdit += this.OnEditItem;
            _popupListLabel.ItemSelectChange += new EventHandler(OnItemSelectChange);
            _popupListLabel.EditEnd += this.OnListLabelEditEnd;
            _popupListLabel.ItemDoubleClick += new EventHandler(OnItemDoubleClick);

            AddHistoryToListBox();


        }

        #endregion


        #region Event

        public event EventHandler EditEnd;
        public event EventHandler EditStart;

        #endregion

        #region Public Function

        /// <summary>
        /// ndx picks the mode: 0 tries the history popup first, 1 opens the BaseEditor directly,
        /// and any other value does nothing.
        /// </summary>
        public void StartEdit(DataGridViewCustomEditingControl editingControl, DataGridViewCustomEditingValue editValue, int ndx)
        {
            switch (ndx)
            {
                case 0:
                    _editValue = editValue;
                    _editingControl = editingControl;
                    _handler = new BaseEditor(_editingElement);

                    _popupWindow.Location = editingControl.EditingControlDataGridView.Location;
                    // The popup is anchored to column 1 of the editing row: the cell rectangle is
                    // converted to screen coordinates and the popup goes just below it at the
                    // cell's width. For example, a cell at screen (300, 120) with height 22 puts
                    // the popup top at 142.
                    Rectangle cellRect = editingControl.EditingControlDataGridView.GetCellDisplayRectangle(1, editingControl.EditingControlRowIndex, false);
                    Point p = editingControl.EditingControlDataGridView.PointToScreen(cellRect.Location);
                    _popupWindow.Left = p.X;
                    _popupWindow.Top = p.Y + cellRect.Height;
                    _popupWindow.Width = cellRect.Width;
                    _popupWindow.MinimumSize = new System.Drawing.Size(160, 200);

                    //Add histories to list box.
                    _popupListLabel.Values.Items.Clear();
                    // The list was cleared first, so entries loaded at construction or during a
                    // previous edit are not listed twice.
                    AddHistoryToListBox();
                    if (EditStart != null)
                    {
                        EditStart(this, new EventArgs());
                    }
                    // With at least one entry the popup is shown with the first entry selected.
                    // With none, editing falls through to the BaseEditor so a first value can be
                    // typed.
                    if (_popupListLabel != null && _popupListLabel.Values != null && _popupListLabel.Values.Items != null
                        && _popupListLabel.Values.Items.Count > 0)
                    {
                        _popupWindow.Show(true);
                        _popupListLabel.Values.Focus();
                        _popupListLabel.Values.SelectedIndex = 0;
                        _index = _popupListLabel.Values.SelectedIndex;
                    }
                    else
                    {
                        // OnEditEnd is subscribed before StartEdit so that the inner editor's
                        // completion comes back here.
                        _handler.EditEnd += OnEditEnd;
                        _handler.StartEdit(_editingControl, _editValue, ndx);
                    }

                    break;

                case 1:
                    _editValue = editValue;
                    _editingControl = editingControl;
                    _handler = new BaseEditor(_editingElement); 
                    _handler.EditEnd += OnEditEnd;
                    if (EditStart != null)
                    {
                        EditStart(this, new EventArgs());
                    }
                    _handler.StartEdit(_editingControl, _editValue, ndx);
                    break;

                default:
                    break;
            }

        }

        /// <summary>
        /// True when the inner editor changed the value; otherwise the flag set by a history
        /// double-click.
        /// </summary>
        public bool ValueChanged
        {
            get { return _handler.ValueChanged ? _handler.ValueChanged : _valueChanged; }
        }

        /// <summary>
        /// After OnEditEnd this is the inner editor's value object; after a double-click it is the
        /// value rebuilt from history.
        /// </summary>
        public DataGridViewCustomEditingValue ReturnValue
        {
            get { return this._editValue; }
        }

        #endregion

        #region Private Function

        /// <summary>
        /// Handles completion of the inner editor: it stores the cleaned result, updates the
        /// history and forwards EditEnd.
        /// </summary>
        private void OnEditEnd(object sender, EventArgs e)
        {
            //when the _handler.ValueChanged==false, return immediately.
            if (!_handler.ValueChanged)
            {
                if (EditEnd != null)
                    EditEnd(sender, e);
                return;
            }

            // A null result clears the cell. Otherwise empty elements are stripped; EditValue
            // becomes null when the element has no text at all.
            if (_handler.ReturnValue == null)
            {
                _editValue.DisplayValue = "";
                _editValue.EditValue = null;
            }
            else
            {
                _editValue.EditValue = Helper.RemoveEmptyElement(_handler.ReturnValue.EditValue as XmlElement);
            }


            // Only results with display text are stored. An entry is display text, "&&", then the
            // stripped element's XML, e.g. "abc&&<x>abc</x>".
            if (_handler.ReturnValue != null && !String.IsNullOrEmpty(_handler.ReturnValue.DisplayValue))
            {
                string history = _handler.ReturnValue.DisplayValue + "&&" + ((XmlElement)_editValue.EditValue).OuterXml;
                // The list is reloaded so that the membership test below sees the current history.
                _popupListLabel.Values.Items.Clear();
                AddHistoryToListBox();

                // A display value already listed is passed to ChangeHistory with its list
                // position. A new one is added under the capacity limit.
                if (_popupListLabel.Values.Items.Contains(_handler.ReturnValue.DisplayValue))
                {

                    int currentIndexHistory = _popupListLabel.Values.Items.IndexOf(_handler.ReturnValue.DisplayValue);
                    HistoryHelper.ChangeHistory(_editingElement.QualifiedName.Name, history, currentIndexHistory);
                    


                }
                else
                {
                    HistoryHelper.AddToHistory(_editingElement.QualifiedName.Name, history, _historyCapacity);
                }
            }

            // The element was stripped in place, so the inner result exposed here also lacks the
            // removed empty elements.
            _editValue = _handler.ReturnValue;

            if (EditEnd != null)
            {
                EditEnd(sender, e);
            }

        }

        /// <summary>
        /// Appends the text before the first "&amp;&amp;" of each stored entry, in stored order, so
        /// list positions match history positions.
        /// </summary>
        private void AddHistoryToListBox()
        {
            List<string> historys = HistoryHelper.FindHistory(this._editingElement.QualifiedName.Name);
            if (historys != null && historys.Count >= 0)
            {
                for (int i = 0; i < historys.Count; i++)
                {
                    int index = historys[i].IndexOf("&&");
                    string displayValue = historys[i].Substring(0, index);
                    this._popupListLabel.Values.Items.Add(displayValue);
                }
            }
        }


        /// <summary>
        /// Ends editing with the selected history entry without opening the inner editor. The text
        /// before "&amp;&amp;" becomes the display value, and the rest is parsed as the element.
        /// </summary>
        public void OnItemDoubleClick(object sender, EventArgs e)
        {
            DataGridViewCustomEditingValue newEditValue = null;
            this._index = this._popupListLabel.Values.SelectedIndex;
            if (this._index >= 0)
            {
                List<string> historys = HistoryHelper.FindHistory(_editingElement.QualifiedName.Name);
                if (historys != null && historys.Count > 0 && this._index < historys.Count)
                {
                    int indexEditValue = historys[this._index].IndexOf("&&");
                    if (indexEditValue < 0)
                    {
                        return;
                    }

                    // Skips the two separator characters. For "abc&&<x/>", IndexOf gives 3, so the
                    // XML starts at 5 and the display value is the first 3 characters.
                    indexEditValue = indexEditValue + 2;
                    string serialize = historys[this._index].Substring(indexEditValue, historys[this._index].Length - indexEditValue);
                    newEditValue = new DataGridViewCustomEditingValue();
                    newEditValue.DisplayValue = historys[this._index].Substring(0, indexEditValue - 2);
                    XmlDocument doc = new XmlDocument();
                    // With no resolver, external references in the stored XML are not fetched
                    // during parsing.
                    doc.XmlResolver = null;
                    try
                    {

                        doc.LoadXml(serialize);
                        newEditValue.EditValue = doc.DocumentElement;
                    }
                    catch (Exception)
                    {
                        // Unparseable XML still produces a changed value: it carries the display
                        // text and a null element.
                        newEditValue.EditValue = null;
                    }
                }

                // newEditValue stays null when there is no history or the index is past its end.
                // In that case editing ends with _valueChanged cleared.
                if (newEditValue == null)
                {
                    this._valueChanged = false;
                    if (EditEnd != null)
                    {
                        EditEnd(sender, e);
                        return;
                    }
                }
                else
                {
                    this._editValue = newEditValue;
                    this._valueChanged = true;
                    if (EditEnd != null)
                    {
                        EditEnd(sender, e);
                    }
                }
            }
        }
        /// <summary>
        /// Keeps _index in step with the list so that delete acts on the current selection.
        /// </summary>
        public void OnItemSelectChange(object sender, EventArgs e)
        {
            this._index = this._popupListLabel.Values.SelectedIndex;
        }
        /// <summary>
        /// Hides the popup and starts the inner editor, in mode 0, on an empty value.
        /// </summary>
        public void OnNewItem(object sender, EventArgs e)
        {
            this._popupWindow.Hide();
                        

            _handler.EditEnd += OnEditEnd;

            DataGridViewCustomEditingValue newEditValue = new DataGridViewCustomEditingValue("", null);
            _handler.StartEdit(this._editingControl, newEditValue, 0);
        }

        /// <summary>
        /// Removes the history entry at _index, reloads the list and selects the same position, or
        /// the previous one when the last entry was removed. For example, deleting index 2 of 3
        /// entries selects index 1. The popup stays hidden when no entries remain.
        /// </summary>
        public void OnDeleteItem(object sender, EventArgs e)
        {
            this._popupWindow.Hide();
            HistoryHelper.RemoveItemFromHistory(_editingElement.QualifiedName.Name, _index);
            this._popupListLabel.Values.Items.Clear();
            AddHistoryToListBox();
            if (this._popupListLabel.Values.Items.Count <= 0)
            {
                return;
            }
            if (this._index < this._popupListLabel.Values.Items.Count)
            {
                this._popupListLabel.Values.SelectedIndex = this._index;
            }
            else if (this._index > 0)
            {
                this._popupListLabel.Values.SelectedIndex = this._index - 1;
            }
            else if (this._index == 0)
            {
                this._popupListLabel.Values.SelectedIndex = 0;
            }
            this._popupWindow.Show();
        }

        /// <summary>
        /// Opens the inner editor on the selected entry's XML while keeping the current display
        /// text. With no current element, or when the stored XML fails to parse, the current value
        /// is edited instead. With no selection, or an entry lacking "&amp;&amp;", nothing is
        /// opened.
        /// </summary>
        public void OnEditItem(object sender, EventArgs e)
        {
            DataGridViewCustomEditingValue newValue = _editValue;
            this._popupWindow.Hide();

            if (this._editValue != null && this._editValue.EditValue != null)
            {
                _index = this._popupListLabel.Values.SelectedIndex;
                if (_index < 0)
                {
                    return;
                }
                List<string> historys = HistoryHelper.FindHistory(_editingElement.QualifiedName.Name);
                if (historys != null && historys.Count > 0 && this._index < historys.Count)
                {
                    
                    
                        int indexEditValue = historys[this._index].IndexOf("&&");
                        if (indexEditValue < 0)
                        {
                            return;
                        }
                        indexEditValue = indexEditValue + 2;
                        string serialize = historys[this._index].Substring(indexEditValue, historys[this._index].Length - indexEditValue);
                        newValue = new DataGridViewCustomEditingValue();
                        newValue.DisplayValue = _editValue.DisplayValue;
                        XmlDocument doc = new XmlDocument();
                        doc.XmlResolver = null;
                        try
                        {
                            doc.LoadXml(serialize);
                            newValue.EditValue = doc.DocumentElement;
                        }
                        catch (Exception)
                        {
                            newValue = _editValue;
                        } 
                    

                   
                }               
                
               
            }

            _handler.EditEnd += OnEditEnd;
            _handler.StartEdit(this._editingControl, newValue, 0);
        }

        /// <summary>
        /// Only hides the popup; ending the edit is left to the item handlers and OnEditEnd.
        /// </summary>
        private void OnListLabelEditEnd(object sender, EventArgs e)
        {
            this._popupWindow.Hide();
        }
        #endregion

    }
}
