/*
 * Runs a modal dialog that edits the attribute domain values of one grid cell, wrapping a panel
 * that does the actual editing. StartEdit keeps the incoming value, records its XML inner text,
 * loads the panel, raises EditStart and shows the dialog. OnSave replaces the kept value with what
 * the panel produces, sets ValueChanged and raises EditEnd; OnCancel raises EditEnd with
 * ValueChanged false. IsChanged compares the panel's current text against the recorded original.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common;
using Autodesk.Map.Metadata;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
	public class FGDCAttributeDomainValuesEditor : FGDCBaseEditor, IDataGridViewCustomEditingHandler
	{
		public event EventHandler EditEnd;
		public event EventHandler EditStart;

		private FGDCAttributeDomainValuesPanel _attributeDomainPanel = new FGDCAttributeDomainValuesPanel();
		/// <summary>
		/// Stays empty when the cell had no value, so IsChanged reports a change as soon as the
		/// panel yields any non-empty text.
		/// </summary>
		private string _originalValue = string.Empty;
		private DataGridViewCustomEditingValue _editValue;
		private bool _valueChanged;
		private System.ComponentModel.IContainer components;

		public FGDCAttributeDomainValuesEditor()
		{
			this.InitializeComponent();
			_attributeDomainPanel.Dock = DockStyle.Fill;
			_attributeDomainPanel.MetadataElementSelected += new MetadataElementSelectedHanlder(_attributeDomainPanel_MetadataElementSelected);
			this.Controls.Add(_attributeDomainPanel);
			this.Size = new Size(525, 460);
			// Keeps the lower pane 108 pixels tall; for a height of 400 the splitter goes to 292,
			// and shorter editors keep the default distance.
			if (_spEditor.Height > 108)
			{
				_spEditor.SplitterDistance = _spEditor.Height - 108;
			}			
		}

		public bool ValueChanged
		{
			get
			{
				return _valueChanged;
			}
		}

		public DataGridViewCustomEditingValue ReturnValue
		{
			get
			{
				return _editValue;
			}
		}

		protected override Control EditorControl
		{
			get
			{
				return _attributeDomainPanel;
			}
		}

		public new void StartEdit(DataGridViewCustomEditingControl editingControl, DataGridViewCustomEditingValue editValue, int ndx)
		{
			_editValue = editValue;
			if (_editValue != null && _editValue.EditValue != null)
			{
				// Only the inner text is kept, so later comparisons ignore attributes and element
				// structure.
				_originalValue = (_editValue.EditValue as System.Xml.XmlElement).InnerText;
			}
			_attributeDomainPanel.LoadAttributeDomainType(editValue);
			this.StartPosition = FormStartPosition.CenterParent;
			// EditStart is raised before ShowDialog, which blocks until the dialog closes.
			if (EditStart != null)
			{
				EditStart(this, new EventArgs());
			}
			this.ShowDialog();
		}

		protected override bool IsChanged
		{
			get
			{
				string inputValue = string.Empty;
				DataGridViewCustomEditingValue inputEditValue = _attributeDomainPanel.SaveAttributeDomainType();
				if (inputEditValue != null && inputEditValue.EditValue != null)
				{
					inputValue = (inputEditValue.EditValue as System.Xml.XmlElement).InnerText;
				}
				// The comparison is case-sensitive: "Codes" against "codes" counts as changed.
				return string.Compare(_originalValue, inputValue, false) == 0 ? false : true;
			}
		}

		protected override void OnSave(object sender, EventArgs e)
		{
			_editValue = _attributeDomainPanel.SaveAttributeDomainType();
			// A panel result with no XML element shows as an empty cell instead of keeping stale
			// display text.
			if (_editValue.EditValue == null)
			{
				_editValue.DisplayValue = string.Empty;
			}
			_valueChanged = true;
			if (EditEnd != null)
			{
				EditEnd(sender, e);
			}
		}

		protected override void OnCancel(object sender, EventArgs e)
		{
			// The value passed to StartEdit is left in place, so ReturnValue still returns it
			// after a cancel.
			_valueChanged = false;
			if (_editValue.EditValue == null)
			{
				_editValue.DisplayValue = string.Empty;
			}
			if (EditEnd != null)
			{
				EditEnd(sender, e);
			}
		}

		protected override void OnHelp(object sender, EventArgs e)
		{
			MetadataService.Instance.HelpHandler("attribute_domain_values_dialog_box");
		}

		void _attributeDomainPanel_MetadataElementSelected(object sender, MetadataElementSelectedEventArgs e)
		{
			// Shows the description of the element picked in the panel; a missing service or an
			// unknown element name clears the viewer.
			if (MetadataService.Instance != null && MetadataService.Instance.ElementDescriptors.ContainsKey(e.ElementName))
			{
				ElementDescriptor elementDescriptor = MetadataService.Instance.ElementDescriptors[e.ElementName];
				_elementDescriptorViewer.SetDescriptor(elementDescriptor);
			}
			else
			{
				_elementDescriptorViewer.ClearDescriptor();
			}
		}

		#region Component Designer generated code
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FGDCAttributeDomainValuesEditor));
			this.SuspendLayout();
			// 
			// FGDCAttributeDomainValuesEditor
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "FGDCAttributeDomainValuesEditor";
			this.ResumeLayout(false);

		}
		#endregion
	}
}
