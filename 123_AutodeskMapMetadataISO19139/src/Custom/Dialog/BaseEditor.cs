/*
 * A modal dialog edits one XML metadata element in a property tree and hands the result back to a
 * grid cell through IDataGridViewCustomEditingHandler. StartEdit clones the caller's element,
 * builds a root tree node for the schema element, records the element's original inner text,
 * raises EditStart and then blocks in ShowDialog. Save copies the node's element and display text
 * into ReturnValue and sets ValueChanged. Closing without saving compares inner text against the
 * recorded original and asks before discarding. A close that goes through raises EditEnd once, via
 * OnSave or OnCancel, and moving the grid's current row refreshes the descriptor viewer beside the
 * tree.
 */
using System;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Xml.Schema;

using Autodesk.Gis.Map.ToolUtils;
using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.ISO19139.Custom.Dialog
{
    public partial class BaseEditor : Form, IDataGridViewCustomEditingHandler
    {
        #region member variables
        /// <summary>
        /// Working value rebuilt by each StartEdit; after Save it holds the edited element and the
        /// handler's display text.
        /// </summary>
        private DataGridViewCustomEditingValue _editValue = null;
        /// <summary>
        /// Set true only by OnSave and reset by OnCancel, so a cancelled or discarded edit reports
        /// no change.
        /// </summary>
        private bool _valueChanged = false;

        /// <summary>
        /// Inner text of the cloned element taken in StartEdit; IsChanged compares the edited text
        /// against it.
        /// </summary>
        private string _originalValue = String.Empty;

        private XmlSchemaElement _editingElement = null;
        /// <summary>
        /// Root node created anew in each StartEdit; the tree edits its EditElement in place.
        /// </summary>
        private MetadataPropertyTreeNode _editingNode = null;

        private MetadataPropertyTreeView _editintView;
        /// <summary>
        /// Node whose descriptor is currently shown, kept so repeated events for the same row skip
        /// the refresh.
        /// </summary>
        private MetadataPropertyTreeNode _oldSelectedNode = null;

        /// <summary>
        /// Set before Close so FormClosing can tell a save from a cancel and skip the discard
        /// prompt.
        /// </summary>
        private bool _IsSaved = false;
        #endregion

        #region member events, constructors and properties
        /// <summary>
        /// EditEnd
        /// </summary>
        public event EventHandler EditEnd = null;
        /// <summary>
        /// EditStart
        /// </summary>
        public event EventHandler EditStart = null;

        /// <summary>
        /// Creates an editor for the given schema element.
        /// </summary>
        /// <param name="editingElement">editingElement</param>
        public BaseEditor(XmlSchemaElement editingElement)
            : base()
        {
            // Must run first: _editorContainer is created here and receives the tree view at the
            // end of the constructor.
            InitializeComponent();

            this.Icon = Icons.MapIcon;

            _editingElement = editingElement;

            // The tree view is built in code and left empty; StartEdit fills it for each edit.
            _editintView = new MetadataPropertyTreeView(MetadataService.Instance.XmlService);
            
            _editintView.ColumnHeadersVisible = false;
            _editintView.ShowLines = false;
            _editintView.Dock = DockStyle.Fill;
            _editintView.BorderStyle = BorderStyle.None;
            _editintView.Handler = MetadataService.Instance.Handler;

            this.MinimumSize = new Size(450, 530);

            // Keeps the descriptor viewer in step with the row selected in the tree.
            _editintView.CurrentNodeCellChanged +=
                new EventHandler(_editintView_CurrentNodeCellChanged);

            _editorContainer.Controls.Add(_editintView);
        }
        #endregion

        #region IDataGridViewCustomEditingHandler members

        /// <summary>
        /// ValueChanged
        /// </summary>
        public bool ValueChanged
        {
            get { return _valueChanged; }
        }
        /// <summary>
        /// ReturnValue
        /// </summary>
        public DataGridViewCustomEditingValue ReturnValue
        {
            // Null until the first StartEdit; after Save its EditValue is the tree node's element,
            // not a further copy.
            get { return _editValue; }
        }
        /// <summary>
        /// StartEdit
        /// </summary>
        /// <param name="editingControl"></param>
        /// <param name="editValue"></param>
        public void StartEdit(
            DataGridViewCustomEditingControl editingControl,
            DataGridViewCustomEditingValue editValue,
            int ndx)
        {
            // Clearing first leaves only the new root in the tree when the dialog is reused.
            _editintView.Nodes.Clear();

            _editValue = new DataGridViewCustomEditingValue();

            _editValue.DisplayValue = editValue.DisplayValue;

            if (editValue != null && editValue.EditValue != null)
            {
                // XmlElement.Clone is a deep copy, so tree edits leave the caller's element
                // untouched until Save hands the copy back.
                _editValue.EditValue = ((System.Xml.XmlElement)editValue.EditValue).Clone();
            }
            else
            {
                _editValue.EditValue = null;
            }

            _editingNode = new MetadataPropertyTreeNode(
                MetadataService.Instance.XmlService,
                _editingElement,
                MetadataService.Instance.Handler);
            _editingNode.NodeType = PropertyTreeNodeType.GroupNode;
            _editingNode.DataType = PropertyTreeNodeDataType.DeclareType;
            _editintView.Nodes.Add(_editingNode);
            // Child nodes come from the schema; the element is attached afterwards and the root
            // expanded so its children show at once.
            _editingNode.GenerateSubNodes();

            _editingNode.EditElement = _editValue.EditValue as System.Xml.XmlElement;
            _editingNode.Expand();

            // Only these two element names get a resource title; any other type keeps the designer
            // title.
            if (_editingElement.QualifiedName.Name == "CI_Citation")
            {
                this.Text = ResourceMgr.Instance.GetString("Citation_Editor");
            }
            else if (_editingElement.QualifiedName.Name == "CI_ResponsibleParty")
            {
                this.Text = ResourceMgr.Instance.GetString("Responsible_Party_Editor");
            }

            // InnerText joins the text of all descendants and excludes attributes, so edits that
            // only change attributes do not count as changes in IsChanged.
            if (_editValue != null && _editValue.EditValue != null)
            {
                _originalValue = ((System.Xml.XmlElement)_editValue.EditValue).InnerText;
            }

            this.StartPosition = FormStartPosition.CenterParent;
            fireEditStart();
            // ShowDialog blocks until the form closes, so StartEdit returns only after Save or
            // Cancel has settled ReturnValue and ValueChanged.
            this.ShowDialog();
        }
        #endregion

        #region methods
        /// <summary>
        /// OnLoad
        /// </summary>
        /// <param name="e"></param>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // Subclasses may supply an extra control; it is docked into the same container as the
            // tree view.
            if (EditorControl != null)
            {
                EditorControl.Dock = DockStyle.Fill;
                this._editorContainer.Controls.Add(EditorControl);
            }
        }
        /// <summary>
        /// EditorControl
        /// </summary>
        protected virtual Control EditorControl
        {
            get
            {
                // The base editor supplies none, so only the tree view is shown.
                return null;
            }
        }
        /// <summary>
        /// Did editing change the data
        /// </summary>
        protected virtual bool IsChanged
        {
            get
            {
                // A null EditElement counts as empty text: with an original of "abc" and no
                // element, "abc" against "" differs and reports a change.
                string newValue = string.Empty;
                if (_editingNode.EditElement != null)
                {
                    newValue = _editingNode.EditElement.InnerText;
                }

                // A case-sensitive, culture-aware comparison, so "Abc" against "abc" also counts
                // as changed.
                return (String.Compare(_originalValue, newValue, false) != 0);
            }
        }
        /// <summary>
        /// OnSave
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected virtual void OnSave(object sender, EventArgs e)
        {
            this._editValue.EditValue = _editingNode.EditElement;
            // Display text comes from the shared handler, so the grid cell shows the handler's
            // rendering of the edited node.
            this._editValue.DisplayValue = MetadataService.Instance.Handler.GetDisplayValue(_editingNode);
            this._valueChanged = true;

            fireEditEnd(sender, e);
        }
        /// <summary>
        /// OnCancel
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected virtual void OnCancel(object sender, EventArgs e)
        {
            this._valueChanged = false;

            fireEditEnd(sender, e);
        }
        /// <summary>
        /// OnHelp
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected virtual void OnHelp(object sender, EventArgs e)
        {
        }
        #endregion

        #region private method event handlers
        private void _btnCancel_Click(object sender, EventArgs e)
        {
            _IsSaved = false;
            this.Close();
        }

        private void _btnSave_Click(object sender, EventArgs e)
        {
            OnSave(sender, e);
            // Set after OnSave and before Close so FormClosing skips the unsaved-changes prompt.
            _IsSaved = true;
            this.Close();
        }

        private void _btnHelp_Click(object sender, EventArgs e)
        {
            // The help topic is picked by element name; OnHelp still runs afterwards for any
            // subclass behaviour.
            if (_editingElement.QualifiedName.Name == "CI_ResponsibleParty")
            {
                MetadataService.Instance.HelpHandler("iso_contact_editor_dialog_box");
            }

            if (_editingElement.QualifiedName.Name == "CI_Citation")
            {
                MetadataService.Instance.HelpHandler("iso_citation_editor_dialog_box");
            }

            OnHelp(sender, e);
        }

        private void BaseEditor_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!_IsSaved)
            {
                // Only a changed value triggers the prompt; an unchanged one is cancelled
                // silently.
                if (IsChanged == true)
                {
                    // Button2 makes No the default, so pressing Enter keeps the dialog open.
                    DialogResult result = MessageBox.Show(
                                            ResourceMgr.Instance.GetString("EditorNoSaveMsg"),
                                            ResourceMgr.Instance.GetString("EditorNoSaveMsgTitle"),
                                            MessageBoxButtons.YesNo,
                                            MessageBoxIcon.Question,
                                            MessageBoxDefaultButton.Button2);

                    if (result == DialogResult.No)
                    {
                        // Answering No cancels the close and keeps the edit; Yes discards it
                        // through OnCancel.
                        e.Cancel = true;
                    }
                    else
                    {
                        OnCancel(sender, e);
                    }
                }
                else
                {
                    OnCancel(sender, e);
                }
            }
        }

        private void _editintView_CurrentNodeCellChanged(object sender, EventArgs e)
        {
            int currentr = _editintView.DataGridView.CurrentCellAddress.Y;

            // When the current row differs from the cached node, the node for that row is fetched
            // and currentr is set to -1 so the check below cannot return early.
            if ((_oldSelectedNode == null)
                || _oldSelectedNode.RowIndex != currentr)
            {
                _oldSelectedNode = _editintView.GetPropertyTreeNode(currentr) as MetadataPropertyTreeNode;
                currentr = -1;
            }

            // With the cached node at row 3 and the current row 5, the node for row 5 is fetched,
            // -1 never equals 5, and the viewer updates; another event at row 5 matches and
            // returns here.
            if ((_oldSelectedNode != null)
                && (_oldSelectedNode.RowIndex == currentr))
            {
                return;
            }

            if (_oldSelectedNode != null)
            {
                _elementDescriptorViewer.SetDescriptor(_oldSelectedNode.Descriptor);
            }
            else
            {
                // No node at the current row leaves the viewer empty.
                _elementDescriptorViewer.ClearDescriptor();
            }
        }
        #endregion

        #region member methods for events

        private void fireEditEnd(object sender, EventArgs e)
        {
            if (this.EditEnd != null)
            {
                // Forwards the original sender and arguments, which may be the Save button or the
                // closing form.
                this.EditEnd(sender, e);
            }
        }

        private void fireEditStart()
        {
            if (this.EditStart != null)
            {
                this.EditStart(this, new EventArgs());
            }
        }
        #endregion
    }
}
