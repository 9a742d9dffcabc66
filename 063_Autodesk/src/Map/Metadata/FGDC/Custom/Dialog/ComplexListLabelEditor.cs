/*
 * Edits an FGDC citation or contact element in a grid cell, either directly in a full editor or by
 * first offering a popup list of earlier entries. StartEdit deserializes the cell's XML into a
 * citeinfoType or cntinfoType and wraps it in the matching editor handler. When history exists
 * (index 0 path), the popup list appears first; its buttons start a new, edited or deleted entry,
 * or a double-click takes an entry as is. OnEditEnd writes the handler's result back into
 * _editValue and records it in HistoryHelper under _elementName. Callers read ValueChanged and
 * ReturnValue after EditEnd fires.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
  public class ComplexListLabelEditor : IDataGridViewCustomEditingHandler
  {
    #region Fields
    /// <summary>
    /// Popup hosting _popupListLabel; shown below the edited cell and hidden whenever a full editor
    /// opens.
    /// </summary>
    private PopupWindow _popupWindow;
    private PopupListLabelEditControl _popupListLabel;
    /// <summary>
    /// Replaced with a new editor object on every edit path, so the EditEnd subscription is made
    /// again each time.
    /// </summary>
    private IPopupWindowCustomEditingHandler _handler;
    private DataGridViewCustomEditingControl _editingControl;
    private DataGridViewCustomEditingValue _editValue;
    private string _elementName;
    private cntinfoType _cntinfoType;
    private citeinfoType _citeinfoType;
    /// <summary>
    /// Passed to HistoryHelper.AddToHistory as the history size limit for new entries.
    /// </summary>
    private static int ListHistoryCapacity = 10;
    /// <summary>
    /// Selected row of the popup list; the list is filled in history order, so the same number
    /// indexes HistoryHelper.FindHistory.
    /// </summary>
    private int _index;
    /// <summary>
    /// Set only by a history double-click; ValueChanged also consults the handler's own flag.
    /// </summary>
    private bool _valueChanged;
    #endregion

    #region class constructor
    /// <summary>
    /// Constructor of the ComplexListLabelEditor
    /// </summary>
    /// <param name="elementName">elementName: cntinfo, citeinfo</param>
    public ComplexListLabelEditor(string elementName)
    {
      _elementName  = elementName;
      _popupWindow = new PopupWindow();
      _popupListLabel = new PopupListLabelEditControl();
      _popupWindow.PopupControl = _popupListLabel as IPopupControl;
      // Wires every popup button and list event to this editor; the popup only signals, and these
      // handlers do the work.
      _popupListLabel.ItemNew += new EventHandler(OnNewItem);
      _popupListLabel.ItemDelete += new EventHandler(OnDeleteItem);
      _popupListLabel.ItemEdit += new EventHandler(OnEditItem);
      _popupListLabel.ItemSelectChange += new EventHandler(OnItemSelectChange);
      _popupListLabel.EditEnd += new EventHandler(OnListLabelEditEnd);
      _popupListLabel.ItemDoubleClick += new EventHandler(OnItemDoubleClick);
      // Fills the list once here; StartEdit clears and refills it before each use.
      AddHistoryToListBox();
    }
    #endregion

    #region public properties
    /// <summary>
    /// Gets a value indicating whether value has changed
    /// </summary>
    public bool ValueChanged
    {
      // True if the full editor changed the value or a history entry was picked by double-click.
      get { return _handler.ValueChanged ? _handler.ValueChanged : _valueChanged; }
    }

    /// <summary>
    /// Gets return value
    /// </summary>
    public DataGridViewCustomEditingValue ReturnValue
    {
      get { return _editValue; }
    }

    /// <summary>
    /// Occurs when edit ends
    /// </summary>
    public event EventHandler EditEnd;

    /// <summary>
    /// Occurs when edit starts
    /// </summary>
    public event EventHandler EditStart;
    #endregion
    #region public methods
    /// <summary>
    /// Start editing
    /// </summary>
    /// <param name="editingControl">the editing control</param>
    /// <param name="editValue">the edit value</param>
    /// <param name="ndx">the index in the data grid view</param>
    public void StartEdit(DataGridViewCustomEditingControl editingControl,
                          DataGridViewCustomEditingValue editValue,
                          int ndx)
    {
      // Index 0 may offer history first; index 1 always opens the full editor; any other value
      // does nothing.
      switch (ndx)
      {
        case 0:
          _editValue = editValue;
          _editingControl = editingControl;
          if (_elementName == "citeinfo")
          {
            // A missing or unreadable value yields an empty citeinfoType, so the editor always
            // gets an object.
            _citeinfoType = Helper.Deserialize(editValue, typeof(citeinfoType)) as citeinfoType;
            if (_citeinfoType == null)
            {
              _citeinfoType = new citeinfoType();
            }
            _handler = new FGDCCitationinfoEditor(_citeinfoType);
          }
          else if (_elementName == "cntinfo")
          {
            _cntinfoType = Helper.Deserialize(editValue, typeof(cntinfoType)) as cntinfoType;
            _handler = new FGDCContactinfoEditor(_cntinfoType);
          }
          // Owned by the editor, which the window manager keeps it above: once a dialog opened from the editor has
          // closed, Mono activates the editor again after the popup shows, and an unowned popup was left behind it.
          _popupWindow.Owner = editingControl.FindForm();
          // The popup is placed just under column 1 of the editing row, in screen coordinates, at
          // that cell's width but no smaller than 160 by 200.
          _popupWindow.Location = editingControl.EditingControlDataGridView.Location;
          Rectangle rect = editingControl.EditingControlDataGridView.GetCellDisplayRectangle(1, editingControl.EditingControlRowIndex, false);
          Point location = editingControl.EditingControlDataGridView.PointToScreen(rect.Location);
          _popupWindow.Left = location.X;           
          _popupWindow.Top = location.Y + rect.Height;
          _popupWindow.Width = rect.Width;
          _popupWindow.MinimumSize = new System.Drawing.Size(160, 200);
          
          // Cleared and refilled because history may have changed since the constructor or an
          // earlier edit.
          _popupListLabel.Values.Items.Clear();
          AddHistoryToListBox();
          if (EditStart != null)
          {
            EditStart(this, new EventArgs());
          }
          // The popup is offered only when history entries exist; with none, the full editor opens
          // at once.
          if (this._popupListLabel != null && this._popupListLabel.Values != null && 
              _popupListLabel.Values.Items != null && _popupListLabel.Values.Items.Count > 0)
          {
            _popupWindow.Show(true);
            this._popupListLabel.Values.Focus();
            // Preselects the first entry and records it in _index so Edit and Delete act on it
            // without a click.
            this._popupListLabel.Values.SelectedIndex = 0;
            _index = this._popupListLabel.Values.SelectedIndex;
          }
          else
          {
            // Subscribed before StartEdit so OnEditEnd receives the editor's result.
            _handler.EditEnd += new EventHandler(OnEditEnd);
            _handler.StartEdit();
          }
          break;
        case 1:
          _editValue = editValue;
          _editingControl = editingControl;
          if (_elementName == "citeinfo")
          {
            _citeinfoType = Helper.Deserialize(editValue, typeof(citeinfoType)) as citeinfoType;
            if (_citeinfoType == null)
            {
              _citeinfoType = new citeinfoType();
            }
            _handler = new FGDCCitationinfoEditor(_citeinfoType);
          }
          else if (_elementName == "cntinfo")
          {
            _cntinfoType = Helper.Deserialize(editValue, typeof(cntinfoType)) as cntinfoType;
            _handler = new FGDCContactinfoEditor(_cntinfoType);
          }
          _handler.EditEnd += new EventHandler(OnEditEnd);
          if (EditStart != null)
          {
            EditStart(this, new EventArgs());
          }
          _handler.StartEdit();
          break;
      }
    }
    #endregion

    #region private methods
    /// <summary>
    /// Copies the editor's result into _editValue and the history, then raises EditEnd; if nothing
    /// changed, only EditEnd is raised.
    /// </summary>
    private void OnEditEnd(object sender, EventArgs e)
    {
      if (!_handler.ValueChanged)
      {
        if (EditEnd != null)
        {
          EditEnd(sender, e);
        }
        return;      
      }
      if (_handler.ReturnValue == null)
      {
        // A null result clears the cell's text and XML.
        _editValue.DisplayValue = "";
        _editValue.EditValue = null;
      }
      else
      {
        // Serializes the edited object into _editValue, then drops empty XML elements from it.
        Helper.Serialize(_editValue, _handler.ReturnValue, _handler.ReturnValue.GetType());
        _editValue.EditValue = Helper.RemoveEmptyElement(_editValue.EditValue as System.Xml.XmlElement);
      }

      if (!string.IsNullOrEmpty(_handler.DisplayValue))
      {
        // History entries are stored as display text, "&&", then the element's XML, e.g. "Office
        // A&&<cntinfo>...</cntinfo>".
        string newLabelValue = _handler.DisplayValue + "&&" + (_editValue.EditValue as System.Xml.XmlElement).OuterXml;
        _popupListLabel.Values.Items.Clear();
        // Rebuilt first so list positions match the current history before looking up the display
        // text.
        AddHistoryToListBox();
        // An entry with the same display text is replaced at its position (the first match);
        // otherwise a new entry is added under the capacity limit.
        if (_popupListLabel.Values.Items.Contains(_handler.DisplayValue))
        {
          int index = _popupListLabel.Values.Items.IndexOf(_handler.DisplayValue);
          HistoryHelper.ChangeHistory(_elementName, newLabelValue, index);
        }
        else
        {
          HistoryHelper.AddToHistory(_elementName, newLabelValue, ListHistoryCapacity);
        }
      }
      _editValue.DisplayValue = _handler.DisplayValue;



      if (EditEnd != null)
      {
        EditEnd(sender, e);
      }
    }

    /// <summary>
    /// Get the set of history list
    /// </summary>
    private void AddHistoryToListBox()
    {
      // Each list row shows only the text before the first "&&" of its history entry.
      List<string> historyList = HistoryHelper.FindHistory(_elementName);
      if (historyList != null && historyList.Count >= 0)
      {
        for (int i = 0; i < historyList.Count; i++)
        {
          string displayValue = historyList[i].Substring(0, historyList[i].IndexOf("&&"));
          _popupListLabel.Values.Items.Add(displayValue);
        }
      }
    }


    /// <summary>
    /// Takes the selected history entry as the cell's new value without opening an editor.
    /// </summary>
    public void OnItemDoubleClick(object sender, EventArgs e)
    {
      DataGridViewCustomEditingValue result = null;
      _index = this._popupListLabel.Values.SelectedIndex;
      if (_index >= 0)
      {
        List<string> historyList = HistoryHelper.FindHistory(_elementName);
        if (historyList != null && historyList.Count > 0 && _index < historyList.Count)
        {
          // For "Office A&&<cntinfo/>", the separator is at 8, the XML starts at 10 and is
          // "<cntinfo/>", and the display text is "Office A".
          int index = historyList[_index].IndexOf("&&");
          if (index < 0)
          {
            return;
          }
          index = index + "&&".Length;
          string editValue = historyList[_index].Substring(index, historyList[_index].Length - index);
          result = new DataGridViewCustomEditingValue();
          result.DisplayValue = historyList[_index].Substring(0, index - "&&".Length);
          System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
          try
          {
            xmlDoc.LoadXml(editValue);
            result.EditValue = xmlDoc.DocumentElement as System.Xml.XmlElement;
          }
          catch (Exception)
          {
            // XML that does not parse still yields a result, with display text but no element.
            result.EditValue = null;
          }
        }

        // No matching entry ends the edit with ValueChanged reporting false unless the handler
        // says otherwise.
        if (result == null)
        {
          _valueChanged = false;
          if (EditEnd != null)
          {
            EditEnd(sender, e);
          }
          return;
        }
        else
        {
          // Replaces _editValue with a fresh object rather than filling the caller's, so callers
          // read ReturnValue.
          _editValue = result;
          _valueChanged = true;
          if (EditEnd != null)
          {
            EditEnd(sender, e);
          }
        }
      }
    }

    public void OnItemSelectChange(object sender, EventArgs e)
    {
      _index = this._popupListLabel.Values.SelectedIndex;
    }

    /// <summary>
    /// Opens the full editor on an empty object; an element name other than the two known ones does
    /// nothing after hiding the popup.
    /// </summary>
    public void OnNewItem(object sender, EventArgs e)
    {
      _popupWindow.Hide();
      if (_elementName.Equals("cntinfo"))
      {
        _cntinfoType = new cntinfoType();
        _handler = new FGDCContactinfoEditor(_cntinfoType);
      }
      else if (_elementName.Equals("citeinfo"))
      {
        _citeinfoType = new citeinfoType();
        _handler = new FGDCCitationinfoEditor(_citeinfoType);
      }
      else
        return;
      _handler.EditEnd += new EventHandler(OnEditEnd);
      _handler.StartEdit();

    }

    public void OnDeleteItem(object sender, EventArgs e)
    {
      _popupWindow.Hide();
      // Removes the entry at the selected position and rebuilds the list from the updated history.
      HistoryHelper.RemoveItemFromHistory(_elementName, _index);
      _popupListLabel.Values.Items.Clear();
      AddHistoryToListBox();
      
      // Keeps the selection near the deleted row: with 3 entries and row 2 deleted, 2 remain, so
      // row 1 is selected. When none remain the popup stays hidden.
      if (_popupListLabel.Values.Items.Count > 0)
      {
        if (_index < _popupListLabel.Values.Items.Count)
        {
          _popupListLabel.Values.SelectedIndex = _index;
        }
        else if (_index > 0)
        {
          _popupListLabel.Values.SelectedIndex = _index - 1;
        }
        else if (_index == 0)
        {
          _popupListLabel.Values.SelectedIndex = 0;
        }
        _popupWindow.Show();
      }
    }

    /// <summary>
    /// Opens the full editor on the selected history entry's XML, keeping the cell's current
    /// display text.
    /// </summary>
    public void OnEditItem(object sender, EventArgs e)
    {
      // Starts from the cell's own value, which is used when the cell is empty, no row is
      // selected, or the entry's XML fails to parse.
      DataGridViewCustomEditingValue result = _editValue;
      _popupWindow.Hide();
      if (_editValue != null && _editValue.EditValue != null)
      {
        _index = _popupListLabel.Values.SelectedIndex;
        // No selection ends here with the popup already hidden and no editor opened.
        if (_index < 0)
        {
          return;
        }
        List<string> historyList = HistoryHelper.FindHistory(_elementName);
        if (historyList != null && historyList.Count > 0 && _index < historyList.Count)
        {
          int index = historyList[_index].IndexOf("&&");
          if (index < 0)
          {
            return;
          }
          index = index + "&&".Length;
          string editValueForList = historyList[_index].Substring(index, historyList[_index].Length - index);
          result = new DataGridViewCustomEditingValue();
          result.DisplayValue = _editValue.DisplayValue;
          System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
          try
          {
            xmlDoc.LoadXml(editValueForList);
            result.EditValue = xmlDoc.DocumentElement as System.Xml.XmlElement;
          }
          catch (Exception)
          {
            result = _editValue;
          }
        }
      }

      if (_elementName.Equals("cntinfo"))
      {
        _cntinfoType = Helper.Deserialize(result, typeof(cntinfoType))as cntinfoType;
        _handler = new FGDCContactinfoEditor(_cntinfoType);
      }
      else if (_elementName.Equals("citeinfo"))
      {
        _citeinfoType = Helper.Deserialize(result, typeof(citeinfoType))as citeinfoType;
        _handler = new FGDCCitationinfoEditor(_citeinfoType);
      }
      else
        return;
      _handler.EditEnd += new EventHandler(OnEditEnd);
      _handler.StartEdit();
    }

    /// <summary>
    /// Only hides the popup; EditEnd is raised by the other paths, not here.
    /// </summary>
    private void OnListLabelEditEnd(object sender, EventArgs e)
    {
      _popupWindow.Hide();
    }
    #endregion


  }
}
