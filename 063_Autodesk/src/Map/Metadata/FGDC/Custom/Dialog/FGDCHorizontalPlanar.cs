/*
 * Edits a list of planar coordinate entries in a WinForms user control, and converts them between
 * XML and an in-memory list of planarBindType records. LoadData parses the incoming planar nodes
 * into _planars through ConvertXmlToList. GetValue writes _planars back under a supplied root
 * element through ConvertListToXml. The shared index _Position picks the entry that the navigator
 * buttons step through, and every handler that stores user input writes into that entry, so
 * _Position must point at a valid entry before any such handler runs. Parameter editors in
 * panelParams are built at run time for the selected encoding type. Each is named textBox plus a
 * Param row name, and that name is the only link between a box and its stored value. Entering an
 * editor raises ControlEnter with a descriptor key.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Windows.Forms;
using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
	/// <summary>
	/// Every edit is written into the current planarBindType at once by the event handlers, so the
	/// list, not the controls, is the state that GetValue serializes. The controls are only a view,
	/// which BindListToUI repaints after each move, add or delete.
	/// </summary>
	public class FGDCHorizontalPlanar : UserControl
	{
		/// <summary>
		/// Offsets for the generic parameter grid that comboBoxEncodingType_SelectedIndexChanged
		/// builds for catalogue types without a custom layout. The label column is at x 36 and the
		/// text box column at x 300; the first label row is at y 17 and the first box row at y 10.
		/// </summary>
		private const int LABELXLEFT = 36;
		private const int LABELYTOP = 17;
		private const int TEXTBOXXLEFT = 300;
		private const int TEXTBOXYTOP = 10;
		/// <summary>
		/// Row pitch of that grid: row i is shifted down by i * 28. The third parameter (i = 2)
		/// gets its label at y 17 + 56 = 73 and its text box at y 10 + 56 = 66, so each box sits 7
		/// pixels higher than its label.
		/// </summary>
		private const int ADDY = 28;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private TabControl tabControlPlanar;
		private TabPage tabPagePlanarCoordinateInformation;
		private TabPage tabPageEncodingInformation;
		private RadioButton radioButtonRowandColumn;
		private RadioButton radioButtonDistanceandBearing;
		private RadioButton radioButtonCoordinatePair;
		private ComboBox textBoxplandu;
		private Label labelplandu;
		private GroupBox groupBoxInformation;
		private ComboBox comboBoxEncodingType;
		private Label labelEncodingType;
		private Panel panelParams;
		private RadioButton radioButtonLocalPlanar;
		private RadioButton radioButtonGridCoordinateSystem;
		private RadioButton radioButtonMapProjection;
		/// <summary>
		/// Catalogue of encoding types. GetProjectByDisplayName maps the text shown in
		/// comboBoxEncodingType to a ProjectionType, and the callers that check its result treat
		/// null as a name the catalogue does not know.
		/// </summary>
		private ProjectionTypes _projects;
		/// <summary>
		/// One entry per planar element being edited, in document order. After LoadData it holds at
		/// least one entry, because AddItemToEmptyPlanarList adds a blank one when the XML had
		/// none.
		/// </summary>
		List<planarBindType> _planars = new List<planarBindType>();
		/// <summary>
		/// Index of the entry shown in the editors, and the target of every handler that stores
		/// input. SetPositionandUIEnable sets it to -1 only while the list is empty. The navigation
		/// buttons are enabled in a way that keeps it between 0 and Count - 1.
		/// </summary>
		private int _Position;
		/// <summary>
		/// The navigator belongs to the PopupNavigator passed in. Its BindingSource is cleared in
		/// the constructor, so its buttons only raise Click events, and BindListToNavigator sets
		/// its position, count and enabled states by hand.
		/// </summary>
		private BindingNavigator bindingNavigator;
		/// <summary>
		/// The add and delete handlers hide this form before they show a warning message box.
		/// </summary>
		private Form _popupForm;
		/// <summary>
		/// Public delegate field raised with a DescriptorEventArgs key whenever an editor gains
		/// focus. The key comes either from this control's own editors or is relayed from the three
		/// planci sub-controls. Hosts assign or combine handlers on it directly.
		/// </summary>
		public EventHandler<DescriptorEventArgs> ControlEnter;
		/// <summary>
		/// ucPair and ucRowColumn are two separate instances of the same control, so coordinate
		/// pair and row and column each keep their own text boxes. Whichever of the three is hosted
		/// in groupBoxInformation writes into planci.Param of the current entry through SaveChange.
		/// </summary>
		private FGDCHorizontalPair ucPair;
		private FGDCHorizontalDistance ucDistance;
		private FGDCHorizontalPair ucRowColumn;

		/// <summary>
		/// Builds the designer layout, fills the unit list, takes over the shared navigator and
		/// creates the planci sub-controls. The list stays empty and the editors stay disabled
		/// until LoadData is called.
		/// </summary>
		public FGDCHorizontalPlanar(PopupNavigator navigator)
		{
			InitializeComponent();

			// The unit choices are three localized strings. BeginUpdate and EndUpdate batch the
			// additions into one repaint. The combo still accepts typed text, which
			// textBoxplandu_TextChanged stores as it is.
			this.textBoxplandu.BeginUpdate();
			this.textBoxplandu.Items.Clear();
			this.textBoxplandu.Items.Add(ResourceMgr.Instance.GetString("HorizontalPlanar_Meters"));
			this.textBoxplandu.Items.Add(ResourceMgr.Instance.GetString("HorizontalPlanar_InternationalFeet"));
			this.textBoxplandu.Items.Add(ResourceMgr.Instance.GetString("HorizontalPlanar_SurveyFeet"));
			this.textBoxplandu.EndUpdate();

			this._popupForm = navigator.PopupForm;
			this.bindingNavigator = navigator.Navigator;
			// Detaching the BindingSource stops the navigator from moving on its own. Each button
			// below is routed to a handler that changes _Position and repaints.
			this.bindingNavigator.BindingSource = null;
			this.bindingNavigator.MoveLastItem.Click += new System.EventHandler(this.toolStripButtonMoveLast_Click);
			this.bindingNavigator.MoveNextItem.Click += new System.EventHandler(this.toolStripButtonMoveNext_Click);
			// The position box stays disabled until BindListToNavigator first runs, which happens
			// in LoadData.
			this.bindingNavigator.PositionItem.Enabled = false;
			this.bindingNavigator.MovePreviousItem.Click += new System.EventHandler(this.toolStripButtonMovePrevious_Click);
			this.bindingNavigator.MoveFirstItem.Click += new System.EventHandler(this.toolStripButtonMoveFirst_Click);
			// Delete comes through the navigator's own DeletingItem event rather than from a
			// button's Click.
			navigator.DeletingItem += new System.EventHandler(this.toolStripButtonRemove_Click);
			// The add button is looked up by item name. ToolStripItemCollection returns null for
			// an unknown name, so the navigator must carry an item named exactly
			// bindingNavigatorAddNewItem.
			this.bindingNavigator.Items["bindingNavigatorAddNewItem"].Click += new System.EventHandler(this.toolStripButtonAdd_Click);

			// Each sub-control's SaveChange is routed to SaveChange, which stores the changed text
			// box in planci.Param of the entry at _Position. These events therefore must not fire
			// before the list has an entry.
			this.ucPair = new FGDCHorizontalPair();
			this.ucPair.SaveChange += new EventHandler(this.SaveChange);
			this.ucDistance = new FGDCHorizontalDistance();
			this.ucDistance.SaveChange += new EventHandler(this.SaveChange);
			this.ucRowColumn = new FGDCHorizontalPair();
			this.ucRowColumn.SaveChange += new EventHandler(this.SaveChange);

			// _projects must exist before LoadTypes runs. Checking the map projection radio there
			// fires its CheckedChanged handler, which reads _projects to fill the encoding combo.
			this._projects = new ProjectionTypes();
			this.LoadTypes();
			this.bindingNavigator.Items["bindingNavigatorAddNewItem"].Enabled = true;
			// At this point _planars is still empty, so this sets _Position to -1 and disables the
			// editors until LoadData supplies entries.
			this.SetPositionandUIEnable();
			// Focus events of the fixed editors and of the sub-controls are wired last. Each one
			// ends in ControlEnter with a key naming the element being edited.
			this.textBoxplandu.Enter += new EventHandler(this.textBoxplandu_Enter);
			this.comboBoxEncodingType.Enter += new EventHandler(this.comboBoxEncodingType_Enter);
			ucPair.DescriptorEvent += new EventHandler<DescriptorEventArgs>(uc_DescriptorEvent);
			ucDistance.DescriptorEvent += new EventHandler<DescriptorEventArgs>(uc_DescriptorEvent);
			ucRowColumn.DescriptorEvent += new EventHandler<DescriptorEventArgs>(uc_DescriptorEvent);
		}

		/// <summary>
		/// Reports the key of whichever encoding group is checked: mapproj, gridsys or localp. If
		/// none of the three radios is checked, no event is raised.
		/// </summary>
		void comboBoxEncodingType_Enter(object sender, EventArgs e)
		{
			DescriptorEventArgs arg = null;
			if (this.radioButtonMapProjection.Checked)
			{
				arg = new DescriptorEventArgs("mapproj");
			}
			else if (this.radioButtonGridCoordinateSystem.Checked)
			{
				arg = new DescriptorEventArgs("gridsys");
			}
			else if (this.radioButtonLocalPlanar.Checked)
			{
				arg = new DescriptorEventArgs("localp");
			}
			if (null != arg && null != this.ControlEnter)
			{
				this.ControlEnter(sender, arg);
			}
		}

		/// <summary>
		/// The unit combo always reports the fixed key plandu.
		/// </summary>
		void textBoxplandu_Enter(object sender, EventArgs e)
		{
			DescriptorEventArgs arg = new DescriptorEventArgs("plandu");
			if (null != this.ControlEnter)
			{
				this.ControlEnter(sender, arg);
			}
		}

		/// <summary>
		/// Relays a sub-control's descriptor event unchanged, keeping that sub-control as the
		/// sender, so the host sees the same key the sub-control chose.
		/// </summary>
		void uc_DescriptorEvent(object sender, DescriptorEventArgs e)
		{

			if (null != this.ControlEnter)
			{
				ControlEnter(sender, e);
			}
		}

		/// <summary>
		/// Derives the key from the focused text box's name by removing the textBox prefix. It is
		/// attached only to text boxes created in this class, and their names are textBox plus a
		/// Param row name.
		/// </summary>
		void param_DescriptorEvent(object sender, EventArgs e)
		{
			Control source = sender as Control;
			string desKey = source.Name.Replace("textBox", string.Empty);
			// Numbered row names collapse to their element name. textBoxstdparll2 gives stdparll2,
			// which contains stdparll and so reports stdparll; textBoxobqllong1 reports obqllong.
			// Other names pass through unchanged, so textBoxfeast reports feast.
			if (desKey.Contains("stdparll"))
			{
				desKey = "stdparll";
			}
			if (desKey.Contains("obqllat"))
			{
				desKey = "obqllat";
			}
			if (desKey.Contains("obqllong"))
			{
				desKey = "obqllong";
			}
			DescriptorEventArgs arg = new DescriptorEventArgs(desKey);
			if (null != this.ControlEnter)
			{
				this.ControlEnter(sender, arg);
			}
		}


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

		#region Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FGDCHorizontalPlanar));
			this.tabControlPlanar = new System.Windows.Forms.TabControl();
			this.tabPageEncodingInformation = new System.Windows.Forms.TabPage();
			this.radioButtonLocalPlanar = new System.Windows.Forms.RadioButton();
			this.radioButtonGridCoordinateSystem = new System.Windows.Forms.RadioButton();
			this.radioButtonMapProjection = new System.Windows.Forms.RadioButton();
			this.comboBoxEncodingType = new System.Windows.Forms.ComboBox();
			this.labelEncodingType = new System.Windows.Forms.Label();
			this.panelParams = new System.Windows.Forms.Panel();
			this.tabPagePlanarCoordinateInformation = new System.Windows.Forms.TabPage();
			this.textBoxplandu = new System.Windows.Forms.ComboBox();
			this.labelplandu = new System.Windows.Forms.Label();
			this.radioButtonRowandColumn = new System.Windows.Forms.RadioButton();
			this.radioButtonDistanceandBearing = new System.Windows.Forms.RadioButton();
			this.radioButtonCoordinatePair = new System.Windows.Forms.RadioButton();
			this.groupBoxInformation = new System.Windows.Forms.GroupBox();
			this.tabControlPlanar.SuspendLayout();
			this.tabPageEncodingInformation.SuspendLayout();
			this.tabPagePlanarCoordinateInformation.SuspendLayout();
			this.SuspendLayout();
			// 
			// tabControlPlanar
			// 
			this.tabControlPlanar.Controls.Add(this.tabPageEncodingInformation);
			this.tabControlPlanar.Controls.Add(this.tabPagePlanarCoordinateInformation);
			resources.ApplyResources(this.tabControlPlanar, "tabControlPlanar");
			this.tabControlPlanar.Name = "tabControlPlanar";
			this.tabControlPlanar.SelectedIndex = 0;
			// 
			// tabPageEncodingInformation
			// 
			this.tabPageEncodingInformation.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageEncodingInformation.Controls.Add(this.radioButtonLocalPlanar);
			this.tabPageEncodingInformation.Controls.Add(this.radioButtonGridCoordinateSystem);
			this.tabPageEncodingInformation.Controls.Add(this.radioButtonMapProjection);
			this.tabPageEncodingInformation.Controls.Add(this.comboBoxEncodingType);
			this.tabPageEncodingInformation.Controls.Add(this.labelEncodingType);
			this.tabPageEncodingInformation.Controls.Add(this.panelParams);
			resources.ApplyResources(this.tabPageEncodingInformation, "tabPageEncodingInformation");
			this.tabPageEncodingInformation.Name = "tabPageEncodingInformation";
			// 
			// radioButtonLocalPlanar
			// 
			resources.ApplyResources(this.radioButtonLocalPlanar, "radioButtonLocalPlanar");
			this.radioButtonLocalPlanar.Name = "radioButtonLocalPlanar";
			this.radioButtonLocalPlanar.TabStop = true;
			this.radioButtonLocalPlanar.UseVisualStyleBackColor = true;
			this.radioButtonLocalPlanar.CheckedChanged += new System.EventHandler(this.radioButtonLocalPlanar_CheckedChanged);
			// 
			// radioButtonGridCoordinateSystem
			// 
			resources.ApplyResources(this.radioButtonGridCoordinateSystem, "radioButtonGridCoordinateSystem");
			this.radioButtonGridCoordinateSystem.Name = "radioButtonGridCoordinateSystem";
			this.radioButtonGridCoordinateSystem.TabStop = true;
			this.radioButtonGridCoordinateSystem.UseVisualStyleBackColor = true;
			this.radioButtonGridCoordinateSystem.CheckedChanged += new System.EventHandler(this.radioButtonGridCoordinateSystem_CheckedChanged);
			// 
			// radioButtonMapProjection
			// 
			resources.ApplyResources(this.radioButtonMapProjection, "radioButtonMapProjection");
			this.radioButtonMapProjection.Name = "radioButtonMapProjection";
			this.radioButtonMapProjection.TabStop = true;
			this.radioButtonMapProjection.UseVisualStyleBackColor = true;
			this.radioButtonMapProjection.CheckedChanged += new System.EventHandler(this.radioButtonMapProjection_CheckedChanged);
			// 
			// comboBoxEncodingType
			// 
			this.comboBoxEncodingType.FormattingEnabled = true;
			resources.ApplyResources(this.comboBoxEncodingType, "comboBoxEncodingType");
			this.comboBoxEncodingType.Name = "comboBoxEncodingType";
			this.comboBoxEncodingType.SelectedIndexChanged += new System.EventHandler(this.comboBoxEncodingType_SelectedIndexChanged);
			// 
			// labelEncodingType
			// 
			resources.ApplyResources(this.labelEncodingType, "labelEncodingType");
			this.labelEncodingType.Name = "labelEncodingType";
			// 
			// panelParams
			// 
			this.panelParams.BackColor = System.Drawing.SystemColors.Control;
			resources.ApplyResources(this.panelParams, "panelParams");
			this.panelParams.Name = "panelParams";
			// 
			// tabPagePlanarCoordinateInformation
			// 
			this.tabPagePlanarCoordinateInformation.BackColor = System.Drawing.SystemColors.Control;
			this.tabPagePlanarCoordinateInformation.Controls.Add(this.textBoxplandu);
			this.tabPagePlanarCoordinateInformation.Controls.Add(this.labelplandu);
			this.tabPagePlanarCoordinateInformation.Controls.Add(this.radioButtonRowandColumn);
			this.tabPagePlanarCoordinateInformation.Controls.Add(this.radioButtonDistanceandBearing);
			this.tabPagePlanarCoordinateInformation.Controls.Add(this.radioButtonCoordinatePair);
			this.tabPagePlanarCoordinateInformation.Controls.Add(this.groupBoxInformation);
			resources.ApplyResources(this.tabPagePlanarCoordinateInformation, "tabPagePlanarCoordinateInformation");
			this.tabPagePlanarCoordinateInformation.Name = "tabPagePlanarCoordinateInformation";
			// 
			// textBoxplandu
			// 
			this.textBoxplandu.FormattingEnabled = true;
			resources.ApplyResources(this.textBoxplandu, "textBoxplandu");
			this.textBoxplandu.Name = "textBoxplandu";
			this.textBoxplandu.TextChanged += new System.EventHandler(this.textBoxplandu_TextChanged);
			// 
			// labelplandu
			// 
			resources.ApplyResources(this.labelplandu, "labelplandu");
			this.labelplandu.Name = "labelplandu";
			// 
			// radioButtonRowandColumn
			// 
			resources.ApplyResources(this.radioButtonRowandColumn, "radioButtonRowandColumn");
			this.radioButtonRowandColumn.Name = "radioButtonRowandColumn";
			this.radioButtonRowandColumn.UseVisualStyleBackColor = true;
			this.radioButtonRowandColumn.CheckedChanged += new System.EventHandler(this.radioButtonRowandColumn_CheckedChanged);
			// 
			// radioButtonDistanceandBearing
			// 
			resources.ApplyResources(this.radioButtonDistanceandBearing, "radioButtonDistanceandBearing");
			this.radioButtonDistanceandBearing.Name = "radioButtonDistanceandBearing";
			this.radioButtonDistanceandBearing.UseVisualStyleBackColor = true;
			this.radioButtonDistanceandBearing.CheckedChanged += new System.EventHandler(this.radioButtonDistanceandBearing_CheckedChanged);
			// 
			// radioButtonCoordinatePair
			// 
			resources.ApplyResources(this.radioButtonCoordinatePair, "radioButtonCoordinatePair");
			this.radioButtonCoordinatePair.Name = "radioButtonCoordinatePair";
			this.radioButtonCoordinatePair.UseVisualStyleBackColor = true;
			this.radioButtonCoordinatePair.CheckedChanged += new System.EventHandler(this.radioButtonCoordinatePair_CheckedChanged);
			// 
			// groupBoxInformation
			// 
			resources.ApplyResources(this.groupBoxInformation, "groupBoxInformation");
			this.groupBoxInformation.Name = "groupBoxInformation";
			this.groupBoxInformation.TabStop = false;
			// 
			// FGDCHorizontalPlanar
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.tabControlPlanar);
			this.Name = "FGDCHorizontalPlanar";
			this.tabControlPlanar.ResumeLayout(false);
			this.tabPageEncodingInformation.ResumeLayout(false);
			this.tabPageEncodingInformation.PerformLayout();
			this.tabPagePlanarCoordinateInformation.ResumeLayout(false);
			this.tabPagePlanarCoordinateInformation.PerformLayout();
			this.ResumeLayout(false);

		}

		#endregion


		/// <summary>
		/// Recomputes every navigator state from _Position and the list count. It must run after
		/// any change to either, since the navigator has no data source of its own.
		/// </summary>
		private void BindListToNavigator()
		{
			this.bindingNavigator.Items["bindingNavigatorDeleteItem"].Enabled = true;
			this.bindingNavigator.Items["bindingNavigatorAddNewItem"].Enabled = true;
			// The position box is 1-based, so _Position 0 shows 1. Delete and add are enabled
			// whatever the position; the remove and add handlers decide which cases they refuse.
			this.bindingNavigator.PositionItem.Text = Convert.ToString(this._Position + 1);
			this.bindingNavigator.PositionItem.Enabled = true;
			this.bindingNavigator.CountItem.Text = "of {" + this._planars.Count.ToString() + "}";
			this.bindingNavigator.CountItem.Enabled = true;
			// First and previous are enabled only away from the first entry, and next and last
			// only before the final one. With three entries and _Position 2, first and previous
			// are on and next and last are off. These limits are what keep the step handlers below
			// inside the list.
			if (this._Position > 0)
			{
				this.bindingNavigator.MoveFirstItem.Enabled = true;
				this.bindingNavigator.MovePreviousItem.Enabled = true;
			}
			else
			{
				this.bindingNavigator.MoveFirstItem.Enabled = false;
				this.bindingNavigator.MovePreviousItem.Enabled = false;
			}
			if (this._Position < this._planars.Count - 1)
			{
				this.bindingNavigator.MoveNextItem.Enabled = true;
				this.bindingNavigator.MoveLastItem.Enabled = true;
			}
			else
			{
				this.bindingNavigator.MoveNextItem.Enabled = false;
				this.bindingNavigator.MoveLastItem.Enabled = false;
			}
		}

		/// <summary>
		/// Each move handler changes _Position and refreshes the navigator before the editors, so
		/// BindListToUI paints the entry at the new position.
		/// </summary>
		private void toolStripButtonMoveFirst_Click(object sender, EventArgs e)
		{
			this._Position = 0;
			this.BindListToNavigator();
			this.BindListToUI();
		}

		private void toolStripButtonMovePrevious_Click(object sender, EventArgs e)
		{
			// The decrement relies on BindListToNavigator having disabled this button at position
			// 0.
			this._Position--;
			this.BindListToNavigator();
			this.BindListToUI();
		}

		private void toolStripButtonMoveNext_Click(object sender, EventArgs e)
		{
			// The increment relies on next being disabled at the last entry.
			this._Position++;
			this.BindListToNavigator();
			this.BindListToUI();
		}

		private void toolStripButtonMoveLast_Click(object sender, EventArgs e)
		{
			this._Position = this._planars.Count - 1;
			this.BindListToNavigator();
			this.BindListToUI();
		}

		/// <summary>
		/// Adds an entry only when the last one already holds something: a non-blank display name,
		/// a non-blank plance or a non-empty plandu. Pressing add twice without typing adds one
		/// blank entry and then shows the warning, with the popup form hidden first.
		/// </summary>
		private void toolStripButtonAdd_Click(object sender, EventArgs e)
		{
			planarBindType lastPlanarBind = this._planars[this._planars.Count - 1];
			if (!string.IsNullOrEmpty(lastPlanarBind.DisplayName.Trim()) || !string.IsNullOrEmpty(lastPlanarBind.planci.plance.Trim()) || !string.IsNullOrEmpty(lastPlanarBind.planci.plandu))
			{
				this.AddOneItem();
			}
			else
			{
				this._popupForm.Visible = false;
				MessageBox.Show(ResourceMgr.Instance.GetString("NavigatorAddWarning"), ResourceMgr.Instance.GetString("WarningMessage"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}

		/// <summary>
		/// Appends a blank entry and makes it current before clearing the editors. The order
		/// matters: ClearUI resets textBoxplandu, whose TextChanged handler writes into the entry
		/// at _Position, so the blank text lands in the new entry and not in the one left behind.
		/// </summary>
		private void AddOneItem()
		{
			planarBindType planar = new planarBindType();
			this._planars.Add(planar);
			this._Position = this._planars.Count - 1;
			this.BindListToNavigator();
			this.ClearUI();
			if (this._Position != -1)
			{
				this.SetUIEnable(true);
			}
			else
			{
				this.SetUIEnable(false);
			}
		}

		/// <summary>
		/// Guarantees at least one entry, so the handlers that index _planars[_Position] always
		/// have a target. It does nothing when the list already has entries.
		/// </summary>
		public void AddItemToEmptyPlanarList()
		{
			if (0 == _planars.Count)
			{
				this.AddOneItem();
			}
		}

		/// <summary>
		/// Unchecking the planci radios runs their handlers, but those act only on a checked radio,
		/// so nothing is written. The group box is emptied, the encoding selection is dropped and
		/// the parameter panel is disposed.
		/// </summary>
		private void ClearUI()
		{
			this.radioButtonCoordinatePair.Checked = false;
			this.radioButtonDistanceandBearing.Checked = false;
			this.radioButtonRowandColumn.Checked = false;
			// Controls.Clear only detaches the hosted sub-control. The three sub-controls stay in
			// their fields, and LoadControl hosts them again later.
			this.groupBoxInformation.Controls.Clear();
			this.textBoxplandu.Text = string.Empty;
			this.comboBoxEncodingType.SelectedIndex = -1;
			this.ClearParamControls();
		}

		/// <summary>
		/// With more than one entry, removes the current one and picks a neighbour. The new index
		/// is (old - 1) % new count, clamped at 0. Removing index 2 of 3 gives 1 % 2 = 1, the new
		/// last entry. Removing index 1 of 3 gives 0. Removing index 0 of 3 gives -1 % 2 = -1 in
		/// C#, which the clamp turns into 0.
		/// </summary>
		private void toolStripButtonRemove_Click(object sender, EventArgs e)
		{
			if (this._planars.Count > 1)
			{
				this._planars.RemoveAt(this._Position);
				this._Position = (this._Position - 1) % this._planars.Count;
				if (this._Position < 0)
				{
					this._Position = 0;
				}
				this.BindListToNavigator();
				this.BindListToUI();
			}
			else
			{
				// The last remaining entry is never taken out of the list. If it holds data, it is
				// replaced by a fresh blank entry through AddItemToEmptyPlanarList, which also
				// resets the editors. If it is already blank, the delete is refused with a
				// warning.
				planarBindType planar = this._planars[0];
				if (!string.IsNullOrEmpty(planar.DisplayName.Trim()) || !string.IsNullOrEmpty(planar.planci.plance.Trim()) || !string.IsNullOrEmpty(planar.planci.plandu))
				{
					this._planars.Clear();
					this.AddItemToEmptyPlanarList();
				}
				else
				{
					this._popupForm.Visible = false;
					MessageBox.Show(ResourceMgr.Instance.GetString("NavigatorDeleteWarning"), ResourceMgr.Instance.GetString("WarningMessage"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
				}
			}
		}

		/// <summary>
		/// Resets the view to the first entry, or to -1 with the editors disabled when the list is
		/// empty. LoadData calls it after AddItemToEmptyPlanarList, so there the first branch is
		/// taken.
		/// </summary>
		private void SetPositionandUIEnable()
		{
			if (this._planars.Count > 0)
			{
				this._Position = 0;
				this.SetUIEnable(true);
			}
			else
			{
				this._Position = -1;
				this.SetUIEnable(false);
			}
		}

		/// <summary>
		/// Turns the planci editors, the unit combo, the encoding combo and the parameter panel on
		/// or off together. The three encoding group radios are not touched.
		/// </summary>
		private void SetUIEnable(bool enabled)
		{
			this.radioButtonCoordinatePair.Enabled = enabled;
			this.radioButtonDistanceandBearing.Enabled = enabled;
			this.radioButtonRowandColumn.Enabled = enabled;
			this.groupBoxInformation.Enabled = enabled;
			this.textBoxplandu.Enabled = enabled;
			this.comboBoxEncodingType.Enabled = enabled;
			this.panelParams.Enabled = enabled;
		}

		/// <summary>
		/// Each Param row is a two-item list of name then value. The search is linear and returns
		/// the first row whose name matches, or -1. With duplicate names, only the first row is
		/// ever read or updated.
		/// </summary>
		private int IndexOfParamName(List<List<string>> param, string paramName)
		{
			for (int i = 0; i < param.Count; i++)
			{
				if (param[i][0] == paramName)
				{
					return i;
				}
			}
			return -1;
		}

		/// <summary>
		/// A missing row reads as an empty string, so editors show blank and the XML writer emits
		/// an empty element rather than failing.
		/// </summary>
		private string GetParamValueByName(List<List<string>> param, string paramName)
		{
			int index = this.IndexOfParamName(param, paramName);
			if (-1 == index)
			{
				return string.Empty;
			}
			else
			{
				return param[index][1];
			}
		}

		/// <summary>
		/// Turns each planar element into one planarBindType. An element with no children is
		/// skipped. Otherwise the first encoding kind found, checked in the order mapproj, gridsys,
		/// localp, fills the projection fields and Param rows, and the planci element fills the
		/// planci fields. A null node list gives an empty list.
		/// </summary>
		private List<planarBindType> ConvertXmlToList(XmlNodeList planarNodes)
		{
			List<planarBindType> planars = new List<planarBindType>();
			if (null != planarNodes)
			{
				for (int i = 0; i < planarNodes.Count; i++)
				{
					XmlElement planarElement = planarNodes[i] as XmlElement;
					if (planarElement.HasChildNodes)
					{
						planarBindType bind = new planarBindType();
						// GetElementsByTagName searches all descendants, not only direct children,
						// so each count below includes nested elements of that name.
						XmlNodeList mapprojNodes = planarElement.GetElementsByTagName("mapproj");
						XmlNodeList gridsysNodes = planarElement.GetElementsByTagName("gridsys");
						XmlNodeList localpNodes = planarElement.GetElementsByTagName("localp");
						if (null != mapprojNodes && 0 != mapprojNodes.Count)
						{
							// With more than one mapproj, nothing is read. With exactly one whose
							// child count is not two, only the type is set. Full parsing needs a
							// name element followed by a projection element.
							if (1 == mapprojNodes.Count)
							{
								XmlElement mapproj = mapprojNodes[0] as XmlElement;
								bind.ProjectType = Planar.mapproj;
								if (2 == mapproj.ChildNodes.Count)
								{
									// The display name comes from the first child's text and the
									// short name from the last child's element name. For a mapproj
									// whose second child is mercator, ShortName becomes mercator.
									bind.DisplayName = mapproj.FirstChild.InnerText;
									bind.ShortName = mapproj.LastChild.Name;
									// A display name the catalogue does not know is kept opaque.
									// ShortName becomes UNKNOWN, and the whole inner XML is stored
									// in one row named value, which ConvertListToXml writes back
									// unchanged.
									if (null == this._projects.GetProjectByDisplayName(bind.DisplayName))
									{
										bind.ShortName = "UNKNOWN";
										bind.Param.Add(new List<string>(new string[] { "value", mapproj.InnerXml }));
									}
									else if (mapproj.LastChild.Name == "mercator")
									{
										XmlElement mercator = mapproj.LastChild as XmlElement;
										// Mercator rows are the plain children, with stdparll
										// numbered as stdparll1 and so on. A choice row names
										// whichever of stdparll or sfequat is present;
										// ConvertListToXml and the radio buttons read it back.
										this.AssignGeneralParamToList(mercator, bind.Param);
										this.AddChoiceParam(mercator, "stdparll", bind.Param);
										this.AddChoiceParam(mercator, "sfequat", bind.Param);
									}
									else if (mapproj.LastChild.Name == "obqmerc")
									{
										XmlElement obqmerc = mapproj.LastChild as XmlElement;
										// Oblique mercator is read by child position in
										// AssignobqmercToList, which also records the choice
										// between its two line forms.
										this.AssignobqmercToList(obqmerc, bind.Param);
									}
									else if (mapproj.LastChild.Name == "polarst")
									{
										XmlElement polarst = mapproj.LastChild as XmlElement;
										this.AssignGeneralParamToList(polarst, bind.Param);
										this.AddChoiceParam(polarst, "stdparll", bind.Param);
										this.AddChoiceParam(polarst, "sfprjorg", bind.Param);
									}
									else
									{
										// Every other known projection stores each child of the
										// projection element as a row named after that child.
										this.AssignGeneralParamToList(mapproj.LastChild as XmlElement, bind.Param);
									}
								}
							}
						}
						else if (null != gridsysNodes && 0 != gridsysNodes.Count)
						{
							// Grid systems follow the same shape as mapproj: one gridsys with a
							// name element and a grid element, whose element name becomes
							// ShortName.
							if (1 == gridsysNodes.Count)
							{
								XmlElement gridsys = gridsysNodes[0] as XmlElement;
								bind.ProjectType = Planar.gridsys;
								if (2 == gridsys.ChildNodes.Count)
								{
									bind.DisplayName = gridsys.FirstChild.InnerText;
									bind.ShortName = gridsys.LastChild.Name;
									if (null == this._projects.GetProjectByDisplayName(bind.DisplayName))
									{
										bind.ShortName = "UNKNOWN";
										bind.Param.Add(new List<string>(new string[] { "value", gridsys.InnerXml }));
									}
									else if (bind.ShortName == "utm")
									{
										XmlElement utm = gridsys.LastChild as XmlElement;
										// For utm, the first child's text is the zone, and the
										// last child is the projection whose children become rows.
										// A utm whose first child reads 18 gives a utmzone row of
										// 18.
										bind.Param.Add(new List<string>(new string[] { "utmzone", utm.FirstChild.InnerText }));
										this.AssignGeneralParamToList(utm.LastChild as XmlElement, bind.Param);
									}
									else if (bind.ShortName == "ups")
									{
										XmlElement ups = gridsys.LastChild as XmlElement;
										bind.Param.Add(new List<string>(new string[] { "upszone", ups.FirstChild.InnerText }));
										this.AssignGeneralParamToList(ups.LastChild as XmlElement, bind.Param);
										// The choice search for ups runs inside the projection
										// element, which is the last child of ups.
										this.AddChoiceParam(ups.LastChild as XmlElement, "stdparll", bind.Param);
										this.AddChoiceParam(ups.LastChild as XmlElement, "sfprjorg", bind.Param);
									}
									else if (bind.ShortName == "spcs")
									{
										XmlElement spcs = gridsys.LastChild as XmlElement;
										bind.Param.Add(new List<string>(new string[] { "spcszone", spcs.FirstChild.InnerText }));
										// For spcs, the projection child decides the rows. obqmerc
										// is read by position and records obqlazim or obqlpt as
										// the choice. lambertc, transmer and polycon store their
										// children, and whichever of them is present under spcs
										// becomes the choice. Any other projection name adds only
										// the zone row.
										XmlElement spcsProjection = spcs.LastChild as XmlElement;
										if (spcsProjection.Name == "obqmerc")
										{
											this.AssignobqmercToList(spcsProjection, bind.Param);
										}
										else if (spcsProjection.Name == "lambertc" || spcsProjection.Name == "transmer" || spcsProjection.Name == "polycon")
										{
											this.AssignGeneralParamToList(spcsProjection, bind.Param);
											this.AddChoiceParam(spcs, "lambertc", bind.Param);
											this.AddChoiceParam(spcs, "transmer", bind.Param);
											this.AddChoiceParam(spcs, "polycon", bind.Param);
										}
									}
									else if (bind.ShortName == "arcsys")
									{
										XmlElement arcsys = gridsys.LastChild as XmlElement;
										// arcsys stores its zone, the children of its projection,
										// and a choice of equirect or azimequi, whichever occurs
										// under arcsys.
										bind.Param.Add(new List<string>(new string[] { "arczone", arcsys.FirstChild.InnerText }));
										this.AssignGeneralParamToList(arcsys.LastChild as XmlElement, bind.Param);
										this.AddChoiceParam(arcsys, "equirect", bind.Param);
										this.AddChoiceParam(arcsys, "azimequi", bind.Param);
									}
									else if (bind.ShortName == "othergrd")
									{
										// othergrd keeps its whole text as one row of the same
										// name.
										bind.Param.Add(new List<string>(new string[] { "othergrd", gridsys.LastChild.InnerText }));
									}
								}
							}
						}
						else if (null != localpNodes && 0 != localpNodes.Count && 1 == localpNodes.Count)
						{
							// localp gets a fixed display name and short name. BindListToUI looks
							// that display name up in the catalogue to check the matching group
							// radio.
							XmlElement localp = localpNodes[0] as XmlElement;
							bind.ProjectType = Planar.localp;
							bind.DisplayName = "Local Planar";
							bind.ShortName = "localp";
							if (2 == localp.ChildNodes.Count)
							{
								// With two children, the rows are named after those children's
								// element names. Otherwise blank localpd and localpgi rows are
								// added, so the editors and the writer find both names.
								bind.Param.Add(new List<string>(new string[] { localp.FirstChild.Name, localp.FirstChild.InnerText }));
								bind.Param.Add(new List<string>(new string[] { localp.LastChild.Name, localp.LastChild.InnerText }));
							}
							else
							{
								bind.Param.Add(new List<string>(new string[] { "localpd", string.Empty }));
								bind.Param.Add(new List<string>(new string[] { "localpgi", string.Empty }));
							}
						}

						// planci is read only when exactly one exists below the planar element.
						// plance is taken only from its first child and plandu only from its last.
						XmlNodeList planciNodes = planarElement.GetElementsByTagName("planci");
						if (null != planciNodes && 1 == planciNodes.Count)
						{
							XmlElement planci = planciNodes[0] as XmlElement;
							if (null != planci.FirstChild && planci.FirstChild.Name == "plance")
							{
								bind.planci.plance = planci.FirstChild.InnerText;
							}
							if (null != planci.LastChild && planci.LastChild.Name == "plandu")
							{
								bind.planci.plandu = planci.LastChild.InnerText;
							}
							// The second child is read as the representation element, and its
							// children become planci.Param rows. XmlNodeList returns null for an
							// index past the end, so a planci with a single child skips this step.
							if (null != planci.ChildNodes[1] && planci.ChildNodes[1].HasChildNodes)
							{
								this.AssignGeneralParamToList(planci.ChildNodes[1] as XmlElement, bind.planci.Param);
							}
						}
						// An entry is added even when no encoding kind matched, so its planci data
						// is kept.
						planars.Add(bind);
					}
				}
			}
			return planars;
		}

		/// <summary>
		/// Writes one planar element per entry under rootElement, creating nodes with rootElement's
		/// owner document. Each element holds the encoding part chosen by ProjectType and
		/// ShortName, then planci. An entry whose resulting text is blank is left out, so an
		/// untouched entry from AddOneItem produces no element.
		/// </summary>
		private void ConvertListToXml(XmlElement rootElement, List<planarBindType> planars)
		{
			if (0 != planars.Count)
			{
				XmlDocument doc = rootElement.OwnerDocument;
				for (int i = 0; i < planars.Count; i++)
				{
					XmlElement planarElement = doc.CreateElement("planar");
					planarBindType bind = planars[i];
					switch (bind.ProjectType)
					{
						case Planar.mapproj:
							{
								XmlElement mapproj = doc.CreateElement("mapproj");
								planarElement.AppendChild(mapproj);
								// An UNKNOWN or empty short name writes the saved value row back
								// as raw inner XML. Assigning InnerXml parses the string, so it
								// has to be a well-formed fragment; a missing row writes nothing.
								if (bind.ShortName == "UNKNOWN" || string.IsNullOrEmpty(bind.ShortName))
								{
									mapproj.InnerXml = this.GetParamValueByName(bind.Param, "value");
								}
								else
								{
									XmlElement mapprojn = doc.CreateElement("mapprojn");
									mapproj.AppendChild(mapprojn);
									mapprojn.InnerText = bind.DisplayName;
									XmlElement projection = doc.CreateElement(bind.ShortName);
									mapproj.AppendChild(projection);
									// The choice row picks which alternative child is written.
									// With no choice row, neither alternative appears.
									string choice = this.GetParamValueByName(bind.Param, "choice");
									if (bind.ShortName == "mercator")
									{
										if (choice == "stdparll")
										{
											// Row stdparll1 is written as an element named
											// stdparll, because AssignListElementToXml strips the
											// number.
											this.AssignListElementToXml(projection, bind.Param, "stdparll1");
										}
										if (choice == "sfequat")
										{
											this.AssignListElementToXml(projection, bind.Param, "sfequat");
										}
										// The shared mercator rows follow the alternative in this
										// fixed order. A missing row still produces an empty
										// element.
										this.AssignListElementToXml(projection, bind.Param, "longcm");
										this.AssignListElementToXml(projection, bind.Param, "feast");
										this.AssignListElementToXml(projection, bind.Param, "fnorth");
									}
									else if (bind.ShortName == "obqmerc")
									{
										// Oblique mercator writes sfctrlin, then the line form as
										// a nested element, then latprjo, feast and fnorth. These
										// are the same positions AssignobqmercToList reads back.
										this.AssignListElementToXml(projection, bind.Param, "sfctrlin");
										if (choice == "obqlazim")
										{
											XmlElement obqlazim = doc.CreateElement("obqlazim");
											projection.AppendChild(obqlazim);
											this.AssignListElementToXml(obqlazim, bind.Param, "azimangl");
											this.AssignListElementToXml(obqlazim, bind.Param, "azimptl");
										}
										if (choice == "obqlpt")
										{
											XmlElement obqlpt = doc.CreateElement("obqlpt");
											projection.AppendChild(obqlpt);
											this.AssignListElementToXml(obqlpt, bind.Param, "obqllat1");
											this.AssignListElementToXml(obqlpt, bind.Param, "obqllong1");
											this.AssignListElementToXml(obqlpt, bind.Param, "obqllat2");
											this.AssignListElementToXml(obqlpt, bind.Param, "obqllong2");
										}
										this.AssignListElementToXml(projection, bind.Param, "latprjo");
										this.AssignListElementToXml(projection, bind.Param, "feast");
										this.AssignListElementToXml(projection, bind.Param, "fnorth");
									}
									else if (bind.ShortName == "polarst")
									{
										this.AssignListElementToXml(projection, bind.Param, "svlong");
										if (choice == "stdparll")
										{
											this.AssignListElementToXml(projection, bind.Param, "stdparll1");
										}
										if (choice == "sfprjorg")
										{
											this.AssignListElementToXml(projection, bind.Param, "sfprjorg");
										}
										this.AssignListElementToXml(projection, bind.Param, "feast");
										this.AssignListElementToXml(projection, bind.Param, "fnorth");
									}
									else if (bind.ShortName == "mapprojp")
									{
										// mapprojp is written as a single otherprj child, taken
										// from the row of that name.
										this.AssignListElementToXml(projection, bind.Param, "otherprj");
									}
									else
									{
										// Any other projection writes one child per catalogue
										// parameter, in catalogue order, so the element order
										// follows the catalogue and not the order in which rows
										// were stored.
										ProjectionType project = this._projects.GetProjectByDisplayName(bind.DisplayName);
										for (int j = 0; j < project.Parameters.Count; j++)
										{
											this.AssignListElementToXml(projection, bind.Param, project.Parameters[j]);
										}
									}
								}
							}
							break;
						case Planar.gridsys:
							{
								XmlElement gridsys = doc.CreateElement("gridsys");
								planarElement.AppendChild(gridsys);
								if (bind.ShortName == "UNKNOWN" || string.IsNullOrEmpty(bind.ShortName))
								{
									gridsys.InnerXml = this.GetParamValueByName(bind.Param, "value");
								}
								else
								{
									// Grid systems mirror the mapproj layout: a gridsysn name
									// element followed by an element named after ShortName.
									XmlElement gridsysn = doc.CreateElement("gridsysn");
									gridsys.AppendChild(gridsysn);
									gridsysn.InnerText = bind.DisplayName;
									XmlElement grid = doc.CreateElement(bind.ShortName);
									gridsys.AppendChild(grid);
									string choice = this.GetParamValueByName(bind.Param, "choice");
									if (bind.ShortName == "utm")
									{
										// utm writes its zone, then wraps its five projection rows
										// in a transmer element.
										this.AssignListElementToXml(grid, bind.Param, "utmzone");
										XmlElement transmer = doc.CreateElement("transmer");
										grid.AppendChild(transmer);
										this.AssignListElementToXml(transmer, bind.Param, "sfctrmer");
										this.AssignListElementToXml(transmer, bind.Param, "longcm");
										this.AssignListElementToXml(transmer, bind.Param, "latprjo");
										this.AssignListElementToXml(transmer, bind.Param, "feast");
										this.AssignListElementToXml(transmer, bind.Param, "fnorth");
									}
									else if (bind.ShortName == "ups")
									{
										this.AssignListElementToXml(grid, bind.Param, "upszone");
										XmlElement polarst = doc.CreateElement("polarst");
										grid.AppendChild(polarst);
										this.AssignListElementToXml(polarst, bind.Param, "svlong");
										if (choice == "stdparll")
										{
											this.AssignListElementToXml(polarst, bind.Param, "stdparll1");
										}
										if (choice == "sfprjorg")
										{
											this.AssignListElementToXml(polarst, bind.Param, "sfprjorg");
										}
										this.AssignListElementToXml(polarst, bind.Param, "feast");
										this.AssignListElementToXml(polarst, bind.Param, "fnorth");
									}
									else if (bind.ShortName == "spcs")
									{
										// spcs writes its zone followed by one projection element
										// chosen by the choice row. obqlazim and obqlpt both
										// produce an obqmerc wrapper that differs only in the
										// nested line element.
										this.AssignListElementToXml(grid, bind.Param, "spcszone");
										if (choice == "lambertc")
										{
											XmlElement lambertc = doc.CreateElement("lambertc");
											grid.AppendChild(lambertc);
											this.AssignListElementToXml(lambertc, bind.Param, "stdparll1");
											this.AssignListElementToXml(lambertc, bind.Param, "stdparll2");
											this.AssignListElementToXml(lambertc, bind.Param, "longcm");
											this.AssignListElementToXml(lambertc, bind.Param, "latprjo");
											this.AssignListElementToXml(lambertc, bind.Param, "feast");
											this.AssignListElementToXml(lambertc, bind.Param, "fnorth");
										}
										if (choice == "transmer")
										{
											XmlElement transmer = doc.CreateElement("transmer");
											grid.AppendChild(transmer);
											this.AssignListElementToXml(transmer, bind.Param, "sfctrmer");
											this.AssignListElementToXml(transmer, bind.Param, "longcm");
											this.AssignListElementToXml(transmer, bind.Param, "latprjo");
											this.AssignListElementToXml(transmer, bind.Param, "feast");
											this.AssignListElementToXml(transmer, bind.Param, "fnorth");
										}
										if (choice == "obqlazim")
										{
											XmlElement obqmerc = doc.CreateElement("obqmerc");
											grid.AppendChild(obqmerc);
											this.AssignListElementToXml(obqmerc, bind.Param, "sfctrlin");
											XmlElement obqlazim = doc.CreateElement("obqlazim");
											obqmerc.AppendChild(obqlazim);
											this.AssignListElementToXml(obqlazim, bind.Param, "azimangl");
											this.AssignListElementToXml(obqlazim, bind.Param, "azimptl");
											this.AssignListElementToXml(obqmerc, bind.Param, "latprjo");
											this.AssignListElementToXml(obqmerc, bind.Param, "feast");
											this.AssignListElementToXml(obqmerc, bind.Param, "fnorth");
										}
										if (choice == "obqlpt")
										{
											XmlElement obqmerc = doc.CreateElement("obqmerc");
											grid.AppendChild(obqmerc);
											this.AssignListElementToXml(obqmerc, bind.Param, "sfctrlin");
											XmlElement obqlpt = doc.CreateElement("obqlpt");
											obqmerc.AppendChild(obqlpt);
											this.AssignListElementToXml(obqlpt, bind.Param, "obqllat1");
											this.AssignListElementToXml(obqlpt, bind.Param, "obqllong1");
											this.AssignListElementToXml(obqlpt, bind.Param, "obqllat2");
											this.AssignListElementToXml(obqlpt, bind.Param, "obqllong2");
											this.AssignListElementToXml(obqmerc, bind.Param, "latprjo");
											this.AssignListElementToXml(obqmerc, bind.Param, "feast");
											this.AssignListElementToXml(obqmerc, bind.Param, "fnorth");
										}
										if (choice == "polycon")
										{
											XmlElement polycon = doc.CreateElement("polycon");
											grid.AppendChild(polycon);
											this.AssignListElementToXml(polycon, bind.Param, "longcm");
											this.AssignListElementToXml(polycon, bind.Param, "latprjo");
											this.AssignListElementToXml(polycon, bind.Param, "feast");
											this.AssignListElementToXml(polycon, bind.Param, "fnorth");
										}
									}
									else if (bind.ShortName == "arcsys")
									{
										// arcsys writes its zone and then the equirect or azimequi
										// element named by the choice row.
										this.AssignListElementToXml(grid, bind.Param, "arczone");
										if (choice == "equirect")
										{
											XmlElement equirect = doc.CreateElement("equirect");
											grid.AppendChild(equirect);
											this.AssignListElementToXml(equirect, bind.Param, "stdparll1");
											this.AssignListElementToXml(equirect, bind.Param, "longcm");
											this.AssignListElementToXml(equirect, bind.Param, "feast");
											this.AssignListElementToXml(equirect, bind.Param, "fnorth");
										}
										if (choice == "azimequi")
										{
											XmlElement azimequi = doc.CreateElement("azimequi");
											grid.AppendChild(azimequi);
											this.AssignListElementToXml(azimequi, bind.Param, "longcm");
											this.AssignListElementToXml(azimequi, bind.Param, "latprjo");
											this.AssignListElementToXml(azimequi, bind.Param, "feast");
											this.AssignListElementToXml(azimequi, bind.Param, "fnorth");
										}
									}
									else if (bind.ShortName == "othergrd")
									{
										// othergrd is written as plain text inside its element.
										grid.InnerText = this.GetParamValueByName(bind.Param, "othergrd");
									}
								}
							}
							break;
						case Planar.localp:
							{
								// localp always writes both children, empty when their rows are
								// missing.
								XmlElement localp = doc.CreateElement("localp");
								planarElement.AppendChild(localp);
								XmlElement localpd = doc.CreateElement("localpd");
								localp.AppendChild(localpd);
								localpd.InnerText = this.GetParamValueByName(bind.Param, "localpd");
								XmlElement localpgi = doc.CreateElement("localpgi");
								localp.AppendChild(localpgi);
								localpgi.InnerText = this.GetParamValueByName(bind.Param, "localpgi");
							}
							break;
					}

					// planci is written for every entry: plance, then a representation element
					// when plance is one of the three known strings, then plandu.
					XmlElement planci = doc.CreateElement("planci");
					planarElement.AppendChild(planci);
					XmlElement plance = doc.CreateElement("plance");
					planci.AppendChild(plance);
					plance.InnerText = bind.planci.plance;
					// Coordinate pair and row and column share the coordrep layout; its values
					// come from the sub-control rows absres and ordres.
					if (bind.planci.plance == "coordinate pair" || bind.planci.plance == "row and column")
					{
						XmlElement coordrep = doc.CreateElement("coordrep");
						planci.AppendChild(coordrep);
						this.AssignListElementToXml(coordrep, bind.planci.Param, "absres");
						this.AssignListElementToXml(coordrep, bind.planci.Param, "ordres");
					}
					else if (bind.planci.plance == "distance and bearing")
					{
						XmlElement distbrep = doc.CreateElement("distbrep");
						planci.AppendChild(distbrep);
						this.AssignListElementToXml(distbrep, bind.planci.Param, "distres");
						this.AssignListElementToXml(distbrep, bind.planci.Param, "bearres");
						this.AssignListElementToXml(distbrep, bind.planci.Param, "bearunit");
						this.AssignListElementToXml(distbrep, bind.planci.Param, "bearrefd");
						this.AssignListElementToXml(distbrep, bind.planci.Param, "bearrefm");
					}
					XmlElement plandu = doc.CreateElement("plandu");
					planci.AppendChild(plandu);
					plandu.InnerText = bind.planci.plandu;

					// The check covers the InnerText of the whole planar element, so a single
					// non-blank value anywhere keeps the entry.
					if (!string.IsNullOrEmpty(planarElement.InnerText.Trim()))
					{
						rootElement.AppendChild(planarElement);
					}
				}
			}
		}

		/// <summary>
		/// Adds a choice row naming nodeName when exactly one descendant of that name exists below
		/// element; with zero or several, none is added. It is called once for each alternative. If
		/// two choice rows result, GetParamValueByName reads the first.
		/// </summary>
		private void AddChoiceParam(XmlElement element, string nodeName, List<List<string>> param)
		{
			XmlNodeList nodes = element.GetElementsByTagName(nodeName);
			if (null != nodes && 1 == nodes.Count)
			{
				param.Add(new List<string>(new string[] { "choice", nodeName }));
			}
		}

		/// <summary>
		/// Copies each child as a row of name and inner text. stdparll children are numbered by
		/// occurrence, so two of them become stdparll1 and stdparll2. These match the editor names
		/// such as textBoxstdparll1 and the names ConvertListToXml asks for.
		/// </summary>
		private void AssignGeneralParamToList(XmlElement element, List<List<string>> param)
		{
			int stdparllIndex = 1;
			for (int i = 0; i < element.ChildNodes.Count; i++)
			{
				XmlNode child = element.ChildNodes[i];
				if (child.Name != "stdparll")
				{
					param.Add(new List<string>(new string[] { child.Name, child.InnerText }));
				}
				else
				{
					param.Add(new List<string>(new string[] { child.Name + stdparllIndex.ToString(), child.InnerText }));
					stdparllIndex++;
				}
			}
		}

		/// <summary>
		/// Reads oblique mercator by position and expects children in the order sfctrlin, line
		/// element, latprjo, feast, fnorth. The line element's children are also read by position:
		/// two for obqlazim, and four for obqlpt, numbered 1 and 2 for the two points.
		/// </summary>
		private void AssignobqmercToList(XmlElement obqmerc, List<List<string>> param)
		{
			param.Add(new List<string>(new string[] { "sfctrlin", obqmerc.ChildNodes[0].InnerText }));
			XmlNode line = obqmerc.ChildNodes[1];
			if (line.Name == "obqlazim")
			{
				param.Add(new List<string>(new string[] { "azimangl", line.ChildNodes[0].InnerText }));
				param.Add(new List<string>(new string[] { "azimptl", line.ChildNodes[1].InnerText }));
				param.Add(new List<string>(new string[] { "choice", "obqlazim" }));
			}
			else if (line.Name == "obqlpt")
			{
				param.Add(new List<string>(new string[] { "obqllat1", line.ChildNodes[0].InnerText }));
				param.Add(new List<string>(new string[] { "obqllong1", line.ChildNodes[1].InnerText }));
				param.Add(new List<string>(new string[] { "obqllat2", line.ChildNodes[2].InnerText }));
				param.Add(new List<string>(new string[] { "obqllong2", line.ChildNodes[3].InnerText }));
				param.Add(new List<string>(new string[] { "choice", "obqlpt" }));
			}
			param.Add(new List<string>(new string[] { "latprjo", obqmerc.ChildNodes[2].InnerText }));
			param.Add(new List<string>(new string[] { "feast", obqmerc.ChildNodes[3].InnerText }));
			param.Add(new List<string>(new string[] { "fnorth", obqmerc.ChildNodes[4].InnerText }));
		}

		/// <summary>
		/// Appends one child under parentElement holding the value of row paramName, or empty text
		/// when the row is missing. Numbered names map back to their element name: obqllong2 writes
		/// an obqllong element with the value of row obqllong2.
		/// </summary>
		private void AssignListElementToXml(XmlElement parentElement, List<List<string>> param, string paramName)
		{
			string elementName;
			if (paramName.StartsWith("stdparll"))
			{
				elementName = "stdparll";
			}
			else if (paramName.StartsWith("obqllat"))
			{
				elementName = "obqllat";
			}
			else if (paramName.StartsWith("obqllong"))
			{
				elementName = "obqllong";
			}
			else
			{
				elementName = paramName;
			}
			XmlElement element = parentElement.OwnerDocument.CreateElement(elementName);
			parentElement.AppendChild(element);
			element.InnerText = this.GetParamValueByName(param, paramName);
		}

		/// <summary>
		/// Replaces the whole list with the parsed entries, guarantees one entry and moves to the
		/// first. It then paints the navigator and the editors in that order, since BindListToUI
		/// reads the _Position set just before.
		/// </summary>
		public void LoadData(XmlNodeList planarNodes)
		{
			this._planars = this.ConvertXmlToList(planarNodes);
			this.AddItemToEmptyPlanarList();
			this.SetPositionandUIEnable();
			this.BindListToNavigator();
			this.BindListToUI();
		}

		public string GetDisplayName()
		{
			// Returns the localized caption for this editor.
			return ResourceMgr.Instance.GetString("Planar1");
		}

		/// <summary>
		/// Appends the planar elements to rootElement and returns that same element. Each call
		/// appends again, so a root that already holds them gets duplicates.
		/// </summary>
		public XmlElement GetValue(XmlElement rootElement)
		{
			this.ConvertListToXml(rootElement, this._planars);
			return rootElement;
		}

		private void LoadTypes()
		{
			// Starts with the map projection group. Setting Checked raises
			// radioButtonMapProjection_CheckedChanged, which fills the encoding combo.
			this.radioButtonMapProjection.Checked = true;
		}

		/// <summary>
		/// Swaps the sub-control in the group box. The previous one is detached, not disposed, so
		/// it keeps its text until it is refilled.
		/// </summary>
		private void LoadControl(Control control)
		{
			this.groupBoxInformation.Controls.Clear();
			this.groupBoxInformation.Controls.Add(control);
			control.Dock = DockStyle.Fill;
		}

		/// <summary>
		/// Disposes every control in the parameter panel, together with any font set on it.
		/// </summary>
		private void ClearParamControls()
		{
			// Index 0 is taken on every pass because disposing a control removes it from the
			// panel. The count drops by one each time until the panel is empty.
			while (this.panelParams.Controls.Count > 0)
			{
				this.DisposeParamControl(this.panelParams.Controls[0]);
			}
		}

		/// <summary>
		/// Disposes one panel control, which also removes it from the panel, and any font set on it.
		/// </summary>
		private void DisposeParamControl(Control control)
		{
			// Controls[name] lookups in the LoadByPart methods yield null for a name that is not
			// on the panel, and that null is ignored here.
			if (null == control)
			{
				return;
			}
			// Font is read before Dispose. A control with no font of its own reports its parent's
			// font object, so reference equality with the panel's font marks an inherited font
			// that must not be disposed. The label fonts created in BindListToUI and
			// comboBoxEncodingType_SelectedIndexChanged belong to their labels and are disposed
			// after them.
			System.Drawing.Font font = control.Font;
			bool ownFont = !object.ReferenceEquals(font, this.panelParams.Font);
			control.Dispose();
			if (ownFont)
			{
				font.Dispose();
			}
		}

		/// <summary>
		/// Lists the catalogue entries whose PlanarCode equals 0, then clears the selection and the
		/// parameter panel. CheckedChanged fires only when the value changes, so when BindListToUI
		/// rechecks the same group, the list and panel stay as they are.
		/// </summary>
		private void radioButtonMapProjection_CheckedChanged(object sender, EventArgs e)
		{
			if (this.radioButtonMapProjection.Checked)
			{
				this.comboBoxEncodingType.BeginUpdate();
				this.comboBoxEncodingType.Items.Clear();
				for (int i = 0; i < this._projects.Projects.Count; i++)
				{
					if (0 == this._projects.Projects[i].PlanarCode)
					{
						this.comboBoxEncodingType.Items.Add(this._projects.Projects[i].DisplayName);
					}
				}
				this.comboBoxEncodingType.EndUpdate();
				this.comboBoxEncodingType.Text = string.Empty;
				this.ClearParamControls();
			}
		}

		/// <summary>
		/// Same as the map projection handler, for entries whose PlanarCode is Planar.gridsys.
		/// </summary>
		private void radioButtonGridCoordinateSystem_CheckedChanged(object sender, EventArgs e)
		{
			if (this.radioButtonGridCoordinateSystem.Checked)
			{
				this.comboBoxEncodingType.BeginUpdate();
				this.comboBoxEncodingType.Items.Clear();
				for (int i = 0; i < this._projects.Projects.Count; i++)
				{
					if (Planar.gridsys == this._projects.Projects[i].PlanarCode)
					{
						this.comboBoxEncodingType.Items.Add(this._projects.Projects[i].DisplayName);
					}
				}
				this.comboBoxEncodingType.EndUpdate();
				this.comboBoxEncodingType.Text = string.Empty;
				this.ClearParamControls();
			}
		}

		/// <summary>
		/// Same again, for Planar.localp entries.
		/// </summary>
		private void radioButtonLocalPlanar_CheckedChanged(object sender, EventArgs e)
		{
			if (this.radioButtonLocalPlanar.Checked)
			{
				this.comboBoxEncodingType.BeginUpdate();
				this.comboBoxEncodingType.Items.Clear();
				for (int i = 0; i < this._projects.Projects.Count; i++)
				{
					if (Planar.localp == this._projects.Projects[i].PlanarCode)
					{
						this.comboBoxEncodingType.Items.Add(this._projects.Projects[i].DisplayName);
					}
				}
				this.comboBoxEncodingType.EndUpdate();
				this.comboBoxEncodingType.Text = string.Empty;
				this.ClearParamControls();
			}
		}

		/// <summary>
		/// Repaints every editor from the entry at _Position. Setting the radios, the unit text and
		/// the combo selection fires their handlers, which host sub-controls, rebuild the parameter
		/// panel and write the same values back to the entry. The explicit fills afterwards cover
		/// cases where no handler fired because the value was unchanged.
		/// </summary>
		private void BindListToUI()
		{
			if (0 != this._planars.Count && -1 != this._Position)
			{
				planarBindType bind = this._planars[this._Position];
				// When plance matches a known string, exactly one of the three planci radios ends
				// up checked; otherwise none is. A newly checked radio hosts its sub-control
				// through its handler.
				if (bind.planci.plance == "coordinate pair")
				{
					this.radioButtonCoordinatePair.Checked = true;
				}
				else
				{
					this.radioButtonCoordinatePair.Checked = false;
				}
				if (bind.planci.plance == "distance and bearing")
				{
					this.radioButtonDistanceandBearing.Checked = true;
				}
				else
				{
					this.radioButtonDistanceandBearing.Checked = false;
				}
				if (bind.planci.plance == "row and column")
				{
					this.radioButtonRowandColumn.Checked = true;
				}
				else
				{
					this.radioButtonRowandColumn.Checked = false;
				}
				// Setting the unit text fires textBoxplandu_TextChanged, which writes the same
				// value back to the entry.
				this.textBoxplandu.Text = bind.planci.plandu;
				// The hosted sub-control, if any, is filled from planci.Param. When plance matched
				// none of the three strings, that sub-control may be the one left from the
				// previous entry.
				if (this.groupBoxInformation.Controls.Count > 0)
				{
					this.AssignParamsToControl(this.groupBoxInformation.Controls[0].Controls, bind.planci.Param);
				}

				// The group radio must be set before the combo index. The group handler refills
				// the combo, and IndexOf then finds the display name in that fresh list.
				ProjectionType project = this._projects.GetProjectByDisplayName(bind.DisplayName);
				if (null != project)
				{
					switch (project.PlanarCode)
					{
						case Planar.mapproj:
							this.radioButtonMapProjection.Checked = true;
							break;
						case Planar.gridsys:
							this.radioButtonGridCoordinateSystem.Checked = true;
							break;
						case Planar.localp:
							this.radioButtonLocalPlanar.Checked = true;
							break;
					}
				}
				// A display name not in the list gives IndexOf -1 and clears the selection. A new
				// index fires comboBoxEncodingType_SelectedIndexChanged, which rebuilds
				// panelParams. Because the entry's display name already matches, its Param rows
				// are kept for the fill below.
				this.comboBoxEncodingType.SelectedIndex = this.comboBoxEncodingType.Items.IndexOf(bind.DisplayName);

				// Each custom layout adds several controls, while the hint label alone is one.
				// With one control or none, a notice naming the display name is shown instead of
				// filling editors.
				if (this.panelParams.Controls.Count > 1)
				{
					bool isCustom = false;
					// For types with alternatives, the radio matching the choice row is set first,
					// which builds that alternative's editors; then every text box is filled.
					// Types without alternatives only need the fill. isCustom only stops the last
					// fill from running a second time.
					if (bind.ShortName == "mercator")
					{
						isCustom = true;
						this.AssignCheckToRadioButton(bind.Param, "stdparll", "radioButtonstdparll");
						this.AssignCheckToRadioButton(bind.Param, "sfequat", "radioButtonsfequat");
						this.AssignParamsToControl(this.panelParams.Controls, bind.Param);
					}
					if (bind.ShortName == "obqmerc")
					{
						isCustom = true;
						this.AssignCheckToRadioButton(bind.Param, "obqlazim", "radioButtonobqlazim");
						this.AssignCheckToRadioButton(bind.Param, "obqlpt", "radioButtonobqlpt");
						this.AssignParamsToControl(this.panelParams.Controls, bind.Param);
					}
					if (bind.ShortName == "polarst")
					{
						isCustom = true;
						this.AssignCheckToRadioButton(bind.Param, "stdparll", "radioButtonstdparll");
						this.AssignCheckToRadioButton(bind.Param, "sfprjorg", "radioButtonsfprjorg");
						this.AssignParamsToControl(this.panelParams.Controls, bind.Param);
					}
					if (bind.ShortName == "otherprj")
					{
						isCustom = true;
						this.AssignParamsToControl(this.panelParams.Controls, bind.Param);
					}
					if (bind.ShortName == "utm")
					{
						isCustom = true;
						this.AssignParamsToControl(this.panelParams.Controls, bind.Param);
					}
					if (bind.ShortName == "ups")
					{
						isCustom = true;
						this.AssignCheckToRadioButton(bind.Param, "stdparll", "radioButtonstdparll");
						this.AssignCheckToRadioButton(bind.Param, "sfprjorg", "radioButtonsfprjorg");
						this.AssignParamsToControl(this.panelParams.Controls, bind.Param);
					}
					if (bind.ShortName == "spcs")
					{
						isCustom = true;
						this.AssignCheckToRadioButton(bind.Param, "lambertc", "radioButtonlambertc");
						this.AssignCheckToRadioButton(bind.Param, "transmer", "radioButtontransmer");
						this.AssignCheckToRadioButton(bind.Param, "obqlazim", "radioButtonobqmerc1");
						this.AssignCheckToRadioButton(bind.Param, "obqlpt", "radioButtonobqmerc2");
						this.AssignCheckToRadioButton(bind.Param, "polycon", "radioButtonpolycon");
						this.AssignParamsToControl(this.panelParams.Controls, bind.Param);
					}
					if (bind.ShortName == "arcsys")
					{
						isCustom = true;
						this.AssignCheckToRadioButton(bind.Param, "equirect", "radioButtonequirect");
						this.AssignCheckToRadioButton(bind.Param, "azimequi", "radioButtonazimequi");
						this.AssignParamsToControl(this.panelParams.Controls, bind.Param);
					}
					if (bind.ShortName == "othergrd")
					{
						isCustom = true;
						this.AssignParamsToControl(this.panelParams.Controls, bind.Param);
					}
					if (bind.ShortName == "localp")
					{
						isCustom = true;
						this.AssignParamsToControl(this.panelParams.Controls, bind.Param);
					}
					if (!isCustom)
					{
						this.AssignParamsToControl(this.panelParams.Controls, bind.Param);
					}
				}
				else
				{
					// The notice label gets a font of its own, which DisposeParamControl disposes
					// together with the label on the next clear.
					Label label = new Label();
					label.Text = "\"" + bind.DisplayName + "\"" + ResourceMgr.Instance.GetString("NotSupportedByFGDCLabel");
					label.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.GraphicsUnit.Point);
					this.panelParams.Controls.Add(label);
					label.Location = new System.Drawing.Point(102, 70);
					label.AutoSize = true;
					label.Refresh();
				}
			}
		}

		/// <summary>
		/// Fills every TextBox and ComboBox in the collection from the row named by the control
		/// name minus textBox; a missing row gives empty text. A changed text fires the box's
		/// TextChanged handler, which writes the value back into Param.
		/// </summary>
		private void AssignParamsToControl(Control.ControlCollection controls, List<List<string>> param)
		{
			for (int i = 0; i < controls.Count; i++)
			{
				if (controls[i] is TextBox || controls[i] is ComboBox)
				{
					string paramName = controls[i].Name.Replace("textBox", string.Empty);
					controls[i].Text = this.GetParamValueByName(param, paramName);
				}
			}
		}

		/// <summary>
		/// Checks or unchecks a panel radio by name, depending on whether the choice row equals
		/// choiceName. The radio must already be on the panel. Checking it fires its handler, which
		/// rebuilds that alternative's editors.
		/// </summary>
		private void AssignCheckToRadioButton(List<List<string>> param, string choiceName, string radioButtonName)
		{
			RadioButton radioButton = this.panelParams.Controls[radioButtonName] as RadioButton;
			if (this.GetParamValueByName(param, "choice") == choiceName)
			{
				radioButton.Checked = true;
			}
			else
			{
				radioButton.Checked = false;
			}
		}

		/// <summary>
		/// The three planci radio handlers act only when a radio becomes checked. They host the
		/// matching sub-control, record plance on the current entry and fill the sub-control. They
		/// need a valid _Position, which holds once LoadData has run.
		/// </summary>
		private void radioButtonCoordinatePair_CheckedChanged(object sender, EventArgs e)
		{
			if (this.radioButtonCoordinatePair.Checked)
			{
				this.LoadControl(this.ucPair);
				this._planars[this._Position].planci.plance = "coordinate pair";
				this.AssignUserControlValue(this.ucPair);
			}
		}

		private void radioButtonDistanceandBearing_CheckedChanged(object sender, EventArgs e)
		{
			if (this.radioButtonDistanceandBearing.Checked)
			{
				this.LoadControl(this.ucDistance);
				this._planars[this._Position].planci.plance = "distance and bearing";
				this.AssignUserControlValue(this.ucDistance);
			}
		}

		private void radioButtonRowandColumn_CheckedChanged(object sender, EventArgs e)
		{
			if (this.radioButtonRowandColumn.Checked)
			{
				this.LoadControl(this.ucRowColumn);
				this._planars[this._Position].planci.plance = "row and column";
				this.AssignUserControlValue(this.ucRowColumn);
			}
		}

		/// <summary>
		/// Stores whatever is in the unit combo, typed or picked, on the current entry. It also
		/// runs when ClearUI or BindListToUI set the text.
		/// </summary>
		private void textBoxplandu_TextChanged(object sender, EventArgs e)
		{
			this._planars[this._Position].planci.plandu = this.textBoxplandu.Text;
		}

		/// <summary>
		/// Stores a changed sub-control text box in planci.Param under its name minus textBox.
		/// SaveChangeToParamListOnTime appends the row when the name is new.
		/// </summary>
		private void SaveChange(object sender, EventArgs e)
		{
			Control control = sender as Control;

			planarBindType bind = this._planars[this._Position];
			this.SaveChangeToParamListOnTime(control, bind.planci.Param);
		}

		/// <summary>
		/// Walks only the sub-control's direct children. Each TextBox or ComboBox is loaded through
		/// AssignValueToTextBoxOnTime, which looks the name up in the entry's Param rows and leaves
		/// the box unchanged when no row matches.
		/// </summary>
		private void AssignUserControlValue(UserControl container)
		{
			for (int i = 0; i < container.Controls.Count; i++)
			{
				if (container.Controls[i] is TextBox || container.Controls[i] is ComboBox)
				{
					this.AssignValueToTextBoxOnTime(container.Controls[i], container.Controls[i].Name.Replace("textBox", string.Empty));
				}
			}
		}

		/// <summary>
		/// Rebuilds the parameter panel for the chosen encoding type. Text the catalogue does not
		/// know shows a hint label and stops. A known type retypes the current entry when its
		/// display name differs, clearing its rows. Then either a custom layout for the short names
		/// below or a generic grid of one label and one text box per catalogue parameter is built.
		/// </summary>
		private void comboBoxEncodingType_SelectedIndexChanged(object sender, EventArgs e)
		{
			this.ClearParamControls();
			ProjectionType project = this._projects.GetProjectByDisplayName(this.comboBoxEncodingType.Text);
			// An empty text, as left by ClearUI or a group change, ends here unless the catalogue
			// has an entry with that text.
			if (null == project)
			{
				Label label = new Label();
				label.Text = ResourceMgr.Instance.GetString("SelectEncodingTypeLabel");
				label.Font = new System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.GraphicsUnit.Point);
				this.panelParams.Controls.Add(label);
				label.Location = new System.Drawing.Point(102, 70);
				label.AutoSize = true;
				label.Refresh();
				return;
			}
			if (null != this._planars && 0 != this._planars.Count)
			{
				planarBindType temp = this._planars[this._Position];
				// When the entry already has this display name, as when BindListToUI selects it,
				// the rows are kept so the new boxes can be filled from them. A different name
				// means the type changed, so the old rows are cleared. Switching from Mercator to
				// Polyconic empties Param before the Polyconic boxes are built.
				if (temp.DisplayName != this.comboBoxEncodingType.Text)
				{
					temp.DisplayName = project.DisplayName;
					temp.ProjectType = project.PlanarCode;
					temp.ShortName = project.Name;
					temp.Param.Clear();
				}

				bool isCustom = false;
				#region Map_Projection_Customized
				switch (project.Name)
				{
					case "mercator":
						{
							isCustom = true;
							// For mercator, the two alternative radios are added and their
							// handlers attached before AssignCheckToRadioButton runs. Checking one
							// builds its editor at the top of the panel and records the choice.
							// With no choice row, the first alternative is checked by default.
							RadioButton radiobutton1 = new RadioButton();
							radiobutton1.Name = "radioButtonstdparll";
							radiobutton1.Text = ResourceMgr.Instance.GetString("StandardParallel");
							radiobutton1.AutoSize = true;
							radiobutton1.Refresh();
							radiobutton1.Location = new System.Drawing.Point(7, 34);
							this.panelParams.Controls.Add(radiobutton1);
							radiobutton1.CheckedChanged += new System.EventHandler(this.radioButtonstdparll_CheckedChangedmercator);
							this.AssignCheckToRadioButton(temp.Param, "stdparll", "radioButtonstdparll");
							RadioButton radiobutton2 = new RadioButton();
							radiobutton2.Name = "radioButtonsfequat";
							radiobutton2.Text = ResourceMgr.Instance.GetString("ScaleFacotrAtEquator");
							radiobutton2.AutoSize = true;
							radiobutton2.Refresh();
							radiobutton2.Location = new System.Drawing.Point(7, 81);
							this.panelParams.Controls.Add(radiobutton2);
							radiobutton2.CheckedChanged += new System.EventHandler(this.radioButtonsfequat_CheckedChangedmercator);
							this.AssignCheckToRadioButton(temp.Param, "sfequat", "radioButtonsfequat");
							if (!radiobutton1.Checked && !radiobutton2.Checked)
							{
								radiobutton1.Checked = true;
							}

							// The shared mercator boxes are created empty. Their values are filled
							// later by BindListToUI through AssignParamsToControl, or typed by the
							// user, and the TextChanged delegate stores each change.
							Label labellongcm = new Label();
							labellongcm.Name = "labellongcm";
							labellongcm.Text = ResourceMgr.Instance.GetString("LongitudeCentralMeridianLabel");
							labellongcm.AutoSize = true;
							labellongcm.Refresh();
							int x = 195;
							int y = 53;
							labellongcm.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labellongcm);

							TextBox textBoxlongcm = new TextBox();
							textBoxlongcm.Name = "textBoxlongcm";
							textBoxlongcm.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 402;
							y = 48;
							textBoxlongcm.Location = new System.Drawing.Point(x, y);
							textBoxlongcm.Size = new System.Drawing.Size(130, 20);
							this.panelParams.Controls.Add(textBoxlongcm);
							// The anonymous handler captures this specific text box, so the stored
							// row name comes from that box's name.
							textBoxlongcm.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxlongcm);
								};

							Label labelfeast = new Label();
							labelfeast.Name = "labelfeast";
							labelfeast.Text = ResourceMgr.Instance.GetString("FalseEastingLabel");
							labelfeast.AutoSize = true;
							labelfeast.Refresh();
							x = 195;
							y = 105;
							labelfeast.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelfeast);

							TextBox textBoxfeast = new TextBox();
							textBoxfeast.Name = "textBoxfeast";
							textBoxfeast.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 402;
							y = 101;
							textBoxfeast.Location = new System.Drawing.Point(x, y);
							textBoxfeast.Size = new System.Drawing.Size(130, 20);
							this.panelParams.Controls.Add(textBoxfeast);
							textBoxfeast.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxfeast);
								};

							Label labelfnorth = new Label();
							labelfnorth.Name = "labelfnorth";
							labelfnorth.Text = ResourceMgr.Instance.GetString("FalseNorthingLabel");
							labelfnorth.AutoSize = true;
							labelfnorth.Refresh();
							x = 195;
							y = 152;
							labelfnorth.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelfnorth);

							TextBox textBoxfnorth = new TextBox();
							textBoxfnorth.Name = "textBoxfnorth";
							textBoxfnorth.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 402;
							y = 149;
							textBoxfnorth.Location = new System.Drawing.Point(x, y);
							textBoxfnorth.Size = new System.Drawing.Size(130, 20);
							this.panelParams.Controls.Add(textBoxfnorth);
							textBoxfnorth.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxfnorth);
								};

						}
						break;
					// Oblique mercator builds its two line-form radios and defaults to the azimuth
					// form. It adds sfctrlin, the one box that stays whichever form is picked; the
					// form handlers add the rest.
					case "obqmerc":
						{
							isCustom = true;
							RadioButton radiobutton3 = new RadioButton();
							radiobutton3.Name = "radioButtonobqlazim";
							radiobutton3.Text = ResourceMgr.Instance.GetString("ObliqueLineAzimuth");
							radiobutton3.AutoSize = true;
							radiobutton3.Refresh();
							radiobutton3.Location = new System.Drawing.Point(7, 32);
							this.panelParams.Controls.Add(radiobutton3);

							radiobutton3.CheckedChanged += new System.EventHandler(this.radioButtonobqlazim_CheckedChangedobqmerc);
							this.AssignCheckToRadioButton(temp.Param, "obqlazim", "radioButtonobqlazim");

							RadioButton radiobutton4 = new RadioButton();
							radiobutton4.Name = "radioButtonobqlpt";
							radiobutton4.Text = ResourceMgr.Instance.GetString("ObliqueLinePoint");
							radiobutton4.AutoSize = true;
							radiobutton4.Refresh();
							radiobutton4.Location = new System.Drawing.Point(7, 84);
							this.panelParams.Controls.Add(radiobutton4);
							radiobutton4.CheckedChanged += new System.EventHandler(this.radioButtonobqlpt_CheckedChangedobqmerc);
							this.AssignCheckToRadioButton(temp.Param, "obqlpt", "radioButtonobqlpt");
							if (!radiobutton3.Checked && !radiobutton4.Checked)
							{
								radiobutton3.Checked = true;
							}

							Label labelsfctrlin = new Label();
							labelsfctrlin.Name = "labelsfctrlin";
							labelsfctrlin.Text = ResourceMgr.Instance.GetString("ScaleFactorAtCenterLineLabel");
							labelsfctrlin.AutoSize = true;
							labelsfctrlin.Refresh();
							int x = 209;
							int y = 14;
							labelsfctrlin.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelsfctrlin);

							TextBox textBoxsfctrlin = new TextBox();
							textBoxsfctrlin.Name = "textBoxsfctrlin";
							textBoxsfctrlin.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 436;
							y = 11;
							textBoxsfctrlin.Location = new System.Drawing.Point(x, y);
							textBoxsfctrlin.Size = new System.Drawing.Size(115, 20);
							this.panelParams.Controls.Add(textBoxsfctrlin);
							textBoxsfctrlin.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxsfctrlin);
								};

						}
						break;
					// Polar stereographic follows the same radio pattern as mercator. svlong,
					// feast and fnorth are the fixed boxes, and the alternative's handler places
					// its editor between them.
					case "polarst":
						{
							isCustom = true;
							RadioButton radiobutton5 = new RadioButton();
							radiobutton5.Name = "radioButtonstdparll";
							radiobutton5.Text = ResourceMgr.Instance.GetString("StandardParallel");
							radiobutton5.AutoSize = true;
							radiobutton5.Refresh();
							radiobutton5.Location = new System.Drawing.Point(7, 49);
							this.panelParams.Controls.Add(radiobutton5);
							radiobutton5.CheckedChanged += new System.EventHandler(this.radioButtonstdparll_CheckedChangedPolar);
							this.AssignCheckToRadioButton(temp.Param, "stdparll", "radioButtonstdparll");
							RadioButton radiobutton6 = new RadioButton();
							radiobutton6.Name = "radioButtonsfprjorg";
							radiobutton6.Text = ResourceMgr.Instance.GetString("ScaleFactorAtProjectionOrigin");
							radiobutton6.AutoSize = true;
							radiobutton6.Refresh();
							radiobutton6.Location = new System.Drawing.Point(7, 145);
							this.panelParams.Controls.Add(radiobutton6);
							radiobutton6.CheckedChanged += new System.EventHandler(this.radioButtonsfprjorg_CheckedChanged);
							this.AssignCheckToRadioButton(temp.Param, "sfprjorg", "radioButtonsfprjorg");
							if (!radiobutton5.Checked && !radiobutton6.Checked)
							{
								radiobutton5.Checked = true;
							}

							Label labelsvlong = new Label();
							labelsvlong.Name = "labelsvlong";
							labelsvlong.Text = ResourceMgr.Instance.GetString("StraightVerticalLongitudeFromPole");
							labelsvlong.AutoSize = true;
							labelsvlong.Refresh();
							int x = 165;
							int y = 28;
							labelsvlong.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelsvlong);

							TextBox textBoxsvlong = new TextBox();
							textBoxsvlong.Name = "textBoxsvlong";
							textBoxsvlong.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 410;
							y = 25;
							textBoxsvlong.Location = new System.Drawing.Point(x, y);
							textBoxsvlong.Size = new System.Drawing.Size(130, 20);
							this.panelParams.Controls.Add(textBoxsvlong);
							textBoxsvlong.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxsvlong);
								};

							Label labelfeast = new Label();
							labelfeast.Name = "labelfeast";
							labelfeast.Text = ResourceMgr.Instance.GetString("FalseEastingLabel");
							labelfeast.AutoSize = true;
							labelfeast.Refresh();
							x = 245;
							y = 128;
							labelfeast.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelfeast);

							TextBox textBoxfeast = new TextBox();
							textBoxfeast.Name = "textBoxfeast";
							textBoxfeast.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 410;
							y = 112;
							textBoxfeast.Location = new System.Drawing.Point(x, y);
							textBoxfeast.Size = new System.Drawing.Size(130, 20);
							this.panelParams.Controls.Add(textBoxfeast);
							textBoxfeast.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxfeast);
								};

							Label labelfnorth = new Label();
							labelfnorth.Name = "labelfnorth";
							labelfnorth.Text = ResourceMgr.Instance.GetString("FalseNorthingLabel");
							labelfnorth.AutoSize = true;
							labelfnorth.Refresh();
							x = 245;
							y = 178;
							labelfnorth.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelfnorth);

							TextBox textBoxfnorth = new TextBox();
							textBoxfnorth.Name = "textBoxfnorth";
							textBoxfnorth.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 410;
							y = 162;
							textBoxfnorth.Location = new System.Drawing.Point(x, y);
							textBoxfnorth.Size = new System.Drawing.Size(130, 20);
							this.panelParams.Controls.Add(textBoxfnorth);
							textBoxfnorth.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxfnorth);
								};

						}
						break;
					case "mapprojp":
						{
							// mapprojp offers a single multiline box, stored as the otherprj row,
							// which is the name ConvertListToXml writes.
							isCustom = true;
							Label labelotherprj = new Label();
							labelotherprj.Name = "labelotherprj";
							labelotherprj.Text = ResourceMgr.Instance.GetString("OtherProjectionDefinition");
							labelotherprj.AutoSize = true;
							labelotherprj.Refresh();
							int x = 8;
							int y = 82;
							labelotherprj.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelotherprj);

							TextBox textBoxotherprj = new TextBox();
							textBoxotherprj.Name = "textBoxotherprj";
							textBoxotherprj.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 200;
							y = 38;
							textBoxotherprj.Location = new System.Drawing.Point(x, y);
							textBoxotherprj.Size = new System.Drawing.Size(280, 133);
							textBoxotherprj.ScrollBars = ScrollBars.Vertical;
							textBoxotherprj.Multiline = true;
							this.panelParams.Controls.Add(textBoxotherprj);
							textBoxotherprj.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxotherprj);
								};

						}
						break;
					case "ups":
						{
							// ups adds alternative radios as polar stereographic does, plus fixed
							// zone, svlong, feast and fnorth boxes. Its box names match the
							// polarst ones, so both types use the same Param row names.
							isCustom = true;
							RadioButton radiobuttonstdparllUPS = new RadioButton();
							radiobuttonstdparllUPS.Name = "radioButtonstdparll";
							radiobuttonstdparllUPS.Text = ResourceMgr.Instance.GetString("StandardParallel");
							radiobuttonstdparllUPS.AutoSize = true;
							radiobuttonstdparllUPS.Refresh();
							radiobuttonstdparllUPS.Location = new System.Drawing.Point(7, 44);
							this.panelParams.Controls.Add(radiobuttonstdparllUPS);
							radiobuttonstdparllUPS.CheckedChanged += new System.EventHandler(this.radioButtonstdparll_CheckedChangedUPS);
							this.AssignCheckToRadioButton(temp.Param, "stdparll", "radioButtonstdparll");
							RadioButton radiobuttonsfprjorgUPS = new RadioButton();
							radiobuttonsfprjorgUPS.Name = "radioButtonsfprjorg";
							radiobuttonsfprjorgUPS.Text = ResourceMgr.Instance.GetString("ScaleFactorAtProjectionOrigin");
							radiobuttonsfprjorgUPS.AutoSize = true;
							radiobuttonsfprjorgUPS.Refresh();
							radiobuttonsfprjorgUPS.Location = new System.Drawing.Point(7, 125);
							this.panelParams.Controls.Add(radiobuttonsfprjorgUPS);
							radiobuttonsfprjorgUPS.CheckedChanged += new System.EventHandler(this.radioButtonsfprjorg_CheckedChangedUPS);
							this.AssignCheckToRadioButton(temp.Param, "sfprjorg", "radioButtonsfprjorg");
							if (!radiobuttonstdparllUPS.Checked && !radiobuttonsfprjorgUPS.Checked)
							{
								radiobuttonstdparllUPS.Checked = true;
							}

							Label labelupszone = new Label();
							labelupszone.Name = "labelupszone";
							labelupszone.Text = ResourceMgr.Instance.GetString("UPSZoneIdentifierLabel");
							labelupszone.AutoSize = true;
							labelupszone.Refresh();
							int x = 189;
							int y = 23;
							labelupszone.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelupszone);

							TextBox textBoxupszone = new TextBox();
							textBoxupszone.Name = "textBoxupszone";
							textBoxupszone.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 415;
							y = 16;
							textBoxupszone.Location = new System.Drawing.Point(x, y);
							textBoxupszone.Size = new System.Drawing.Size(130, 20);
							this.panelParams.Controls.Add(textBoxupszone);
							textBoxupszone.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxupszone);
								};

							Label labelupsvlong = new Label();
							labelupsvlong.Name = "labelsvlong";
							labelupsvlong.Text = ResourceMgr.Instance.GetString("StraightVerticalLongitudeFromPole");
							labelupsvlong.AutoSize = true;
							labelupsvlong.Refresh();
							x = 189;
							y = 61;
							labelupsvlong.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelupsvlong);

							TextBox textBoxupsvlong = new TextBox();
							textBoxupsvlong.Name = "textBoxsvlong";
							textBoxupsvlong.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 415;
							y = 57;
							textBoxupsvlong.Location = new System.Drawing.Point(x, y);
							textBoxupsvlong.Size = new System.Drawing.Size(130, 20);
							this.panelParams.Controls.Add(textBoxupsvlong);
							textBoxupsvlong.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxupsvlong);
								};

							Label labelupsfeast = new Label();
							labelupsfeast.Name = "labelfeast";
							labelupsfeast.Text = ResourceMgr.Instance.GetString("FalseEastingLabel");
							labelupsfeast.AutoSize = true;
							labelupsfeast.Refresh();
							x = 189;
							y = 153;
							labelupsfeast.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelupsfeast);

							TextBox textBoxupsfeast = new TextBox();
							textBoxupsfeast.Name = "textBoxfeast";
							textBoxupsfeast.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 415;
							y = 150;
							textBoxupsfeast.Location = new System.Drawing.Point(x, y);
							textBoxupsfeast.Size = new System.Drawing.Size(130, 20);
							this.panelParams.Controls.Add(textBoxupsfeast);
							textBoxupsfeast.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxupsfeast);
								};

							Label labelupsfnorth = new Label();
							labelupsfnorth.Name = "labelfnorth";
							labelupsfnorth.Text = ResourceMgr.Instance.GetString("FalseNorthingLabel");
							labelupsfnorth.AutoSize = true;
							labelupsfnorth.Refresh();
							x = 189;
							y = 189;
							labelupsfnorth.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelupsfnorth);

							TextBox textBoxupsfnorth = new TextBox();
							textBoxupsfnorth.Name = "textBoxfnorth";
							textBoxupsfnorth.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 415;
							y = 189;
							textBoxupsfnorth.Location = new System.Drawing.Point(x, y);
							textBoxupsfnorth.Size = new System.Drawing.Size(130, 20);
							this.panelParams.Controls.Add(textBoxupsfnorth);
							textBoxupsfnorth.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxupsfnorth);
								};
						}
						break;
					case "spcs":
						{
							// spcs adds five projection radios, defaulting to lambertc, and a zone
							// box. Each projection handler keeps the zone pair and replaces every
							// other label and text box.
							isCustom = true;
							RadioButton radiobuttonlambertc = new RadioButton();
							radiobuttonlambertc.Name = "radioButtonlambertc";
							radiobuttonlambertc.Text = ResourceMgr.Instance.GetString("LambertConformalConic");
							radiobuttonlambertc.AutoSize = true;
							radiobuttonlambertc.Refresh();
							radiobuttonlambertc.Location = new System.Drawing.Point(1, 4);
							this.panelParams.Controls.Add(radiobuttonlambertc);
							radiobuttonlambertc.CheckedChanged += new System.EventHandler(this.radioButtonlambertc_CheckedChanged);
							this.AssignCheckToRadioButton(temp.Param, "lambertc", "radioButtonlambertc");
							RadioButton radiobuttontransmer = new RadioButton();
							radiobuttontransmer.Name = "radioButtontransmer";
							radiobuttontransmer.Text = ResourceMgr.Instance.GetString("TransverseMercator");
							radiobuttontransmer.AutoSize = true;
							radiobuttontransmer.Refresh();
							radiobuttontransmer.Location = new System.Drawing.Point(1, 44);
							this.panelParams.Controls.Add(radiobuttontransmer);
							radiobuttontransmer.CheckedChanged += new System.EventHandler(this.radioButtontransmer_CheckedChanged);
							this.AssignCheckToRadioButton(temp.Param, "transmer", "radioButtontransmer");
							RadioButton radiobuttonobqlazim = new RadioButton();
							radiobuttonobqlazim.Name = "radioButtonobqmerc1";
							radiobuttonobqlazim.Text = ResourceMgr.Instance.GetString("ObliqueMercatorAzimuth");
							radiobuttonobqlazim.AutoSize = true;
							radiobuttonobqlazim.Refresh();
							radiobuttonobqlazim.Location = new System.Drawing.Point(1, 79);
							this.panelParams.Controls.Add(radiobuttonobqlazim);
							radiobuttonobqlazim.CheckedChanged += new System.EventHandler(this.radioButtonobqmerc1_CheckedChanged);
							this.AssignCheckToRadioButton(temp.Param, "obqlazim", "radioButtonobqmerc1");
							RadioButton radiobuttonobqlpt = new RadioButton();
							radiobuttonobqlpt.Name = "radioButtonobqmerc2";
							radiobuttonobqlpt.Text = ResourceMgr.Instance.GetString("ObliqueMercatorPoint");
							radiobuttonobqlpt.AutoSize = true;
							radiobuttonobqlpt.Refresh();
							radiobuttonobqlpt.Location = new System.Drawing.Point(1, 114);
							this.panelParams.Controls.Add(radiobuttonobqlpt);
							radiobuttonobqlpt.CheckedChanged += new System.EventHandler(this.radioButtonobqmerc2_CheckedChanged);
							this.AssignCheckToRadioButton(temp.Param, "obqlpt", "radioButtonobqmerc2");
							RadioButton radiobuttonpolycon = new RadioButton();
							radiobuttonpolycon.Name = "radioButtonpolycon";
							radiobuttonpolycon.Text = ResourceMgr.Instance.GetString("Polyconic");
							radiobuttonpolycon.AutoSize = true;
							radiobuttonpolycon.Refresh();
							radiobuttonpolycon.Location = new System.Drawing.Point(1, 149);
							this.panelParams.Controls.Add(radiobuttonpolycon);
							radiobuttonpolycon.CheckedChanged += new System.EventHandler(this.radioButtonpolycon_CheckedChanged);
							this.AssignCheckToRadioButton(temp.Param, "polycon", "radioButtonpolycon");
							if (!radiobuttonlambertc.Checked
									&& !radiobuttontransmer.Checked
									&& !radiobuttonobqlazim.Checked
									&& !radiobuttonobqlpt.Checked
									&& !radiobuttonpolycon.Checked)
							{
								radiobuttonlambertc.Checked = true;
							}

							Label labelspcszone = new Label();
							labelspcszone.Name = "labelspcszone";
							labelspcszone.Text = ResourceMgr.Instance.GetString("SPCSZoneIdentifierLabel");
							labelspcszone.AutoSize = true;
							labelspcszone.Refresh();
							int x = 210;
							int y = 27;
							labelspcszone.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelspcszone);

							TextBox textBoxspcszone = new TextBox();
							textBoxspcszone.Name = "textBoxspcszone";
							textBoxspcszone.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 426;
							y = 24;
							textBoxspcszone.Location = new System.Drawing.Point(x, y);
							textBoxspcszone.Size = new System.Drawing.Size(120, 20);
							this.panelParams.Controls.Add(textBoxspcszone);
							textBoxspcszone.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxspcszone);
								};

						}
						break;
					case "arcsys":
						{
							// arcsys adds two projection radios, defaulting to equirect, and a
							// zone box that LoadByPartForARCS keeps.
							isCustom = true;
							RadioButton radioButtonequirect = new RadioButton();
							radioButtonequirect.Name = "radioButtonequirect";
							radioButtonequirect.Text = ResourceMgr.Instance.GetString("Equirectangular");
							radioButtonequirect.AutoSize = true;
							radioButtonequirect.Refresh();
							radioButtonequirect.Location = new System.Drawing.Point(7, 44);
							this.panelParams.Controls.Add(radioButtonequirect);
							radioButtonequirect.CheckedChanged += new System.EventHandler(this.radioButtonequirect_CheckedChanged);
							this.AssignCheckToRadioButton(temp.Param, "equirect", "radioButtonequirect");
							RadioButton radioButtonazimequi = new RadioButton();
							radioButtonazimequi.Name = "radioButtonazimequi";
							radioButtonazimequi.Text = ResourceMgr.Instance.GetString("AzimuthalEquidistant");
							radioButtonazimequi.AutoSize = true;
							radioButtonazimequi.Refresh();
							radioButtonazimequi.Location = new System.Drawing.Point(7, 79);
							this.panelParams.Controls.Add(radioButtonazimequi);
							radioButtonazimequi.CheckedChanged += new System.EventHandler(this.radioButtonazimequi_CheckedChanged);
							this.AssignCheckToRadioButton(temp.Param, "azimequi", "radioButtonazimequi");
							if (!radioButtonequirect.Checked && !radioButtonazimequi.Checked)
							{
								radioButtonequirect.Checked = true;
							}

							Label labelarczone = new Label();
							labelarczone.Name = "labelarczone";
							labelarczone.Text = ResourceMgr.Instance.GetString("ARCSystemZoneIdentifier");
							labelarczone.AutoSize = true;
							labelarczone.Refresh();
							int x = 169;
							int y = 21;
							labelarczone.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelarczone);

							TextBox textBoxarczone = new TextBox();
							textBoxarczone.Name = "textBoxarczone";
							textBoxarczone.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 386;
							y = 18;
							textBoxarczone.Location = new System.Drawing.Point(x, y);
							textBoxarczone.Size = new System.Drawing.Size(130, 20);
							this.panelParams.Controls.Add(textBoxarczone);
							textBoxarczone.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxarczone);
								};

						}
						break;
					case "othergrd":
						{
							// othergrd gets one multiline box, stored as the othergrd row.
							isCustom = true;
							Label labelothergrd = new Label();
							labelothergrd.Name = "labelothergrd";
							labelothergrd.Text = ResourceMgr.Instance.GetString("OtherGridSystemDefinition");
							labelothergrd.AutoSize = true;
							labelothergrd.Refresh();
							int x = 3;
							int y = 82;
							labelothergrd.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labelothergrd);

							TextBox textBoxothergrd = new TextBox();
							textBoxothergrd.Name = "textBoxothergrd";
							textBoxothergrd.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 240;
							y = 48;
							textBoxothergrd.Location = new System.Drawing.Point(x, y);
							textBoxothergrd.Size = new System.Drawing.Size(270, 133);
							textBoxothergrd.ScrollBars = ScrollBars.Vertical;
							textBoxothergrd.Multiline = true;
							this.panelParams.Controls.Add(textBoxothergrd);
							textBoxothergrd.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxothergrd);
								};

						}
						break;
					case "localp":
						{
							// localp gets two multiline boxes whose names give the localpd and
							// localpgi rows that ConvertListToXml writes.
							isCustom = true;
							Label labellocalpd = new Label();
							labellocalpd.Name = "labellocalpd";
							labellocalpd.Text = ResourceMgr.Instance.GetString("LocalPlanarDescription");
							labellocalpd.AutoSize = true;
							labellocalpd.Refresh();
							int x = 9;
							int y = 29;
							labellocalpd.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labellocalpd);

							TextBox textBoxlocalpd = new TextBox();
							textBoxlocalpd.Name = "textBoxlocalpd";
							textBoxlocalpd.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 278;
							y = 16;
							textBoxlocalpd.Location = new System.Drawing.Point(x, y);
							textBoxlocalpd.Size = new System.Drawing.Size(228, 85);
							textBoxlocalpd.ScrollBars = ScrollBars.Vertical;
							textBoxlocalpd.Multiline = true;
							this.panelParams.Controls.Add(textBoxlocalpd);
							textBoxlocalpd.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxlocalpd);
								};

							Label labellocalpgi = new Label();
							labellocalpgi.Name = "labellocalpgi";
							labellocalpgi.Text = ResourceMgr.Instance.GetString("LocalGeoInfomation");
							labellocalpgi.AutoSize = true;
							labellocalpgi.Refresh();
							x = 9;
							y = 124;
							labellocalpgi.Location = new System.Drawing.Point(x, y);
							this.panelParams.Controls.Add(labellocalpgi);

							TextBox textBoxlocalpgi = new TextBox();
							textBoxlocalpgi.Name = "textBoxlocalpgi";
							textBoxlocalpgi.Enter += new EventHandler(this.param_DescriptorEvent);
							x = 278;
							y = 118;
							textBoxlocalpgi.Location = new System.Drawing.Point(x, y);
							textBoxlocalpgi.Size = new System.Drawing.Size(228, 65);
							textBoxlocalpgi.ScrollBars = ScrollBars.Vertical;
							textBoxlocalpgi.Multiline = true;
							this.panelParams.Controls.Add(textBoxlocalpgi);
							textBoxlocalpgi.TextChanged += delegate(object obj, EventArgs arg)
								{
									this.SaveChangeToProjectionParamListOnTime(textBoxlocalpgi);
								};

						}
						break;
				}
				#endregion
				// Catalogue types without a custom layout get one row per entry of
				// project.Parameters, in catalogue order. Each row is labelled with the
				// catalogue's display name for that parameter.
				if (!isCustom)
				{
					//ArrangeLeftValue = 36
					//ArrangeTopValue = 17
					//ArrangeAditionalValue = 28
					//TextBoxProjectionLeftValue = 300
					//TextBoxProjectionTopValue = 10
					//TextBoxProjectionAditionalValue = 28
					for (int i = 0; i < project.Parameters.Count; i++)
					{
						Label label = new Label();
						label.Name = "label" + project.Parameters[i];
						label.Text = this._projects.GetParamDisplayName(project.Parameters[i]) + ResourceMgr.Instance.GetString("ColonSign");
						label.AutoSize = true;
						label.Refresh();
						int x = LABELXLEFT;
						int y = LABELYTOP + i * ADDY;
						label.Location = new System.Drawing.Point(x, y);
						this.panelParams.Controls.Add(label);


						// The box variable is declared inside the loop body, so each TextChanged
						// delegate captures its own box rather than the last one created.
						TextBox textBox = new TextBox();
						textBox.Name = "textBox" + project.Parameters[i];
						textBox.Enter += new EventHandler(this.param_DescriptorEvent);
						// A label ending at x 250 leaves the box at 300; one ending at x 340
						// pushes it to 346.
						x = Math.Max(TEXTBOXXLEFT, label.Right + 6); // past a label longer than the column
						y = TEXTBOXYTOP + i * ADDY;
						textBox.Location = new System.Drawing.Point(x, y);
						textBox.Size = new System.Drawing.Size(180, 20);
						this.panelParams.Controls.Add(textBox);
						textBox.TextChanged += delegate(object obj, EventArgs arg)
							{
								this.SaveChangeToProjectionParamListOnTime(textBox);
							};
					}
				}
			}
		}

		#region projection radiobutton props changed
		#region ARCSYS_CUSTOMIZAED_PROPERTY_CODE
		/// <summary>
		/// The ARCS projection radios rebuild the parameter rows for the chosen projection by its
		/// catalogue display name, then record the choice row.
		/// </summary>
		private void radioButtonazimequi_CheckedChanged(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				this.LoadByPartForARCS("Azimuthal Equidistant");
				this.SaveRadioToListOnTime("azimequi");
			}
		}

		private void radioButtonequirect_CheckedChanged(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				this.LoadByPartForARCS("Equirectangular");
				this.SaveRadioToListOnTime("equirect");
			}
		}

		/// <summary>
		/// Names are collected first and disposed afterwards, because disposing inside the first
		/// loop would shift the indexes being walked. &amp;&amp; binds tighter than ||, so every
		/// text box and label except the arczone pair is removed, and radio buttons stay.
		/// </summary>
		private void LoadByPartForARCS(string displayName)
		{
			List<string> removeControlsKey = new List<string>();
			for (int i = 0; i < this.panelParams.Controls.Count; i++)
			{
				Control c = this.panelParams.Controls[i];
				if (c is TextBox && c.Name != "textBoxarczone" || c is Label && c.Name != "labelarczone")
				{
					removeControlsKey.Add(c.Name);
				}
			}
			for (int i = 0; i < removeControlsKey.Count; i++)
			{
				this.DisposeParamControl(this.panelParams.Controls[removeControlsKey[i]]);
			}

			// Rows follow the zone row at a 39-pixel pitch: row i has its label at y 60 + 39i and
			// its box at y 56 + 39i. The second row (i = 1) therefore sits at 99 and 95.
			ProjectionType project = this._projects.GetProjectByDisplayName(displayName);
			for (int i = 0; i < project.Parameters.Count; i++)
			{
				Label label = new Label();
				label.Name = "label" + project.Parameters[i];
				label.Text = this._projects.GetParamDisplayName(project.Parameters[i]) + ResourceMgr.Instance.GetString("ColonSign");
				label.AutoSize = true;
				label.Refresh();
				int x = 169;
				int y = 21 + 39 + i * 39;
				label.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(label);

				TextBox textBox = new TextBox();
				textBox.Name = "textBox" + project.Parameters[i];
				textBox.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 386;
				y = 18 + 38 + i * 39;
				textBox.Location = new System.Drawing.Point(x, y);
				textBox.Size = new System.Drawing.Size(130, 20);
				this.panelParams.Controls.Add(textBox);
				textBox.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBox);
					};

				// The box is filled from the current entry after its handler is attached, so a
				// stored value is written straight back unchanged. With no stored row, the box
				// stays empty.
				this.AssignValueToTextBoxOnTime(textBox, project.Parameters[i]);
			}
		}
		#endregion
		#region SPCS_CUSTOMIZAED_PROPERTY_CODE
		/// <summary>
		/// The SPCS projection radios call LoadByPartForSPCS with the catalogue display name and
		/// then record the choice. The two oblique forms build their own fixed layouts instead.
		/// </summary>
		private void radioButtonpolycon_CheckedChanged(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				this.LoadByPartForSPCS("Polyconic");
				this.SaveRadioToListOnTime("polycon");
			}
		}

		/// <summary>
		/// Oblique mercator by point under spcs removes every label and text box except the zone
		/// pair. It then builds sfctrlin, the two point pairs and the shared rows, records obqlpt
		/// as the choice and fills each box from the entry's rows.
		/// </summary>
		private void radioButtonobqmerc2_CheckedChanged(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				List<string> removeControlsKey = new List<string>();
				for (int i = 0; i < this.panelParams.Controls.Count; i++)
				{
					Control c = this.panelParams.Controls[i];
					if (c is TextBox && c.Name != "textBoxspcszone" || c is Label && c.Name != "labelspcszone")
					{
						removeControlsKey.Add(c.Name);
					}
				}
				for (int i = 0; i < removeControlsKey.Count; i++)
				{
					this.DisposeParamControl(this.panelParams.Controls[removeControlsKey[i]]);
				}

				Label labelsfctrlin = new Label();
				labelsfctrlin.Name = "labelsfctrlin";
				labelsfctrlin.Text = ResourceMgr.Instance.GetString("ScaleFactorAtCenterLineLabel");
				labelsfctrlin.AutoSize = true;
				labelsfctrlin.Refresh();
				int x = 210;
				int y = 48;
				labelsfctrlin.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelsfctrlin);

				TextBox textBoxsfctrlin = new TextBox();
				textBoxsfctrlin.Name = "textBoxsfctrlin";
				textBoxsfctrlin.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 46;
				textBoxsfctrlin.Location = new System.Drawing.Point(x, y);
				textBoxsfctrlin.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxsfctrlin);
				textBoxsfctrlin.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxsfctrlin);
					};

				// The two latitude and longitude pairs carry suffixes 1 and 2, so they map to
				// separate rows, while param_DescriptorEvent reports each pair under the
				// unnumbered key.
				Label labelobqllat1 = new Label();
				labelobqllat1.Name = "labelobqllat1";
				labelobqllat1.Text = ResourceMgr.Instance.GetString("ObliqueLineLatitude");
				labelobqllat1.AutoSize = true;
				labelobqllat1.Refresh();
				x = 210;
				y = 70;
				labelobqllat1.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelobqllat1);

				TextBox textBoxobqllat1 = new TextBox();
				textBoxobqllat1.Name = "textBoxobqllat1";
				textBoxobqllat1.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 68;
				textBoxobqllat1.Location = new System.Drawing.Point(x, y);
				textBoxobqllat1.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxobqllat1);
				textBoxobqllat1.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxobqllat1);
					};

				Label labelobqllong1 = new Label();
				labelobqllong1.Name = "labelobqllong1";
				labelobqllong1.Text = ResourceMgr.Instance.GetString("ObliqueLineLongitude");
				labelobqllong1.AutoSize = true;
				labelobqllong1.Refresh();
				x = 210;
				y = 92;
				labelobqllong1.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelobqllong1);

				TextBox textBoxobqllong1 = new TextBox();
				textBoxobqllong1.Name = "textBoxobqllong1";
				textBoxobqllong1.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 90;
				textBoxobqllong1.Location = new System.Drawing.Point(x, y);
				textBoxobqllong1.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxobqllong1);
				textBoxobqllong1.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxobqllong1);
					};

				Label labelobqllat2 = new Label();
				labelobqllat2.Name = "labelobqllat2";
				labelobqllat2.Text = ResourceMgr.Instance.GetString("ObliqueLineLatitude");
				labelobqllat2.AutoSize = true;
				labelobqllat2.Refresh();
				x = 210;
				y = 113;
				labelobqllat2.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelobqllat2);

				TextBox textBoxobqllat2 = new TextBox();
				textBoxobqllat2.Name = "textBoxobqllat2";
				textBoxobqllat2.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 112;
				textBoxobqllat2.Location = new System.Drawing.Point(x, y);
				textBoxobqllat2.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxobqllat2);
				textBoxobqllat2.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxobqllat2);
					};

				Label labelobqllong2 = new Label();
				labelobqllong2.Name = "labelobqllong2";
				labelobqllong2.Text = ResourceMgr.Instance.GetString("ObliqueLineLongitude");
				labelobqllong2.AutoSize = true;
				labelobqllong2.Refresh();
				x = 210;
				y = 137;
				labelobqllong2.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelobqllong2);

				TextBox textBoxobqllong2 = new TextBox();
				textBoxobqllong2.Name = "textBoxobqllong2";
				textBoxobqllong2.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 135;
				textBoxobqllong2.Location = new System.Drawing.Point(x, y);
				textBoxobqllong2.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxobqllong2);
				textBoxobqllong2.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxobqllong2);
					};

				Label labellatprjo = new Label();
				labellatprjo.Name = "labellatprjo";
				labellatprjo.Text = ResourceMgr.Instance.GetString("LatitudeProjectionOrigin");
				labellatprjo.AutoSize = true;
				labellatprjo.Refresh();
				x = 210;
				y = 157;
				labellatprjo.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labellatprjo);

				TextBox textBoxlatprjo = new TextBox();
				textBoxlatprjo.Name = "textBoxlatprjo";
				textBoxlatprjo.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 158;
				textBoxlatprjo.Location = new System.Drawing.Point(x, y);
				textBoxlatprjo.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxlatprjo);
				textBoxlatprjo.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxlatprjo);
					};

				Label labelfeast = new Label();
				labelfeast.Name = "labelfeast";
				labelfeast.Text = ResourceMgr.Instance.GetString("FalseEastingLabel");
				labelfeast.AutoSize = true;
				labelfeast.Refresh();
				x = 210;
				y = 181;
				labelfeast.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelfeast);

				TextBox textBoxfeast = new TextBox();
				textBoxfeast.Name = "textBoxfeast";
				textBoxfeast.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 180;
				textBoxfeast.Location = new System.Drawing.Point(x, y);
				textBoxfeast.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxfeast);
				textBoxfeast.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxfeast);
					};

				Label labelfnorth = new Label();
				labelfnorth.Name = "labelfnorth";
				labelfnorth.Text = ResourceMgr.Instance.GetString("FalseNorthingLabel");
				labelfnorth.AutoSize = true;
				labelfnorth.Refresh();
				x = 210;
				y = 205;
				labelfnorth.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelfnorth);

				TextBox textBoxfnorth = new TextBox();
				textBoxfnorth.Name = "textBoxfnorth";
				textBoxfnorth.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 203;
				textBoxfnorth.Location = new System.Drawing.Point(x, y);
				textBoxfnorth.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxfnorth);
				textBoxfnorth.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxfnorth);
					};

				// The choice row is set before the values are loaded. The loads go through
				// AssignValueToTextBoxOnTime, which leaves a box empty when its row does not
				// exist.
				this.SaveRadioToListOnTime("obqlpt");
				this.AssignValueToTextBoxOnTime(textBoxsfctrlin, "sfctrlin");
				this.AssignValueToTextBoxOnTime(textBoxobqllat1, "obqllat1");
				this.AssignValueToTextBoxOnTime(textBoxobqllong1, "obqllong1");
				this.AssignValueToTextBoxOnTime(textBoxobqllat2, "obqllat2");
				this.AssignValueToTextBoxOnTime(textBoxobqllong2, "obqllong2");
				this.AssignValueToTextBoxOnTime(textBoxlatprjo, "latprjo");
				this.AssignValueToTextBoxOnTime(textBoxfeast, "feast");
				this.AssignValueToTextBoxOnTime(textBoxfnorth, "fnorth");
			}
		}

		/// <summary>
		/// Oblique mercator by azimuth under spcs clears the panel the same way as the point form.
		/// It then builds sfctrlin, azimangl, azimptl and the shared latprjo, feast and fnorth
		/// rows, with obqlazim recorded as the choice.
		/// </summary>
		private void radioButtonobqmerc1_CheckedChanged(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				List<string> removeControlsKey = new List<string>();
				for (int i = 0; i < this.panelParams.Controls.Count; i++)
				{
					Control c = this.panelParams.Controls[i];
					if (c is TextBox && c.Name != "textBoxspcszone" || c is Label && c.Name != "labelspcszone")
					{
						removeControlsKey.Add(c.Name);
					}
				}
				for (int i = 0; i < removeControlsKey.Count; i++)
				{
					this.DisposeParamControl(this.panelParams.Controls[removeControlsKey[i]]);
				}

				Label labelsfctrlin = new Label();
				labelsfctrlin.Name = "labelsfctrlin";
				labelsfctrlin.Text = ResourceMgr.Instance.GetString("ScaleFactorAtCenterLineLabel");
				labelsfctrlin.AutoSize = true;
				labelsfctrlin.Refresh();
				int x = 210;
				int y = 52;
				labelsfctrlin.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelsfctrlin);

				TextBox textBoxsfctrlin = new TextBox();
				textBoxsfctrlin.Name = "textBoxsfctrlin";
				textBoxsfctrlin.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 49;
				textBoxsfctrlin.Location = new System.Drawing.Point(x, y);
				textBoxsfctrlin.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxsfctrlin);
				textBoxsfctrlin.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxsfctrlin);
					};

				Label labelazimangl = new Label();
				labelazimangl.Name = "labelazimangl";
				labelazimangl.Text = ResourceMgr.Instance.GetString("AzimuthalAngle");
				labelazimangl.AutoSize = true;
				labelazimangl.Refresh();
				x = 210;
				y = 77;
				labelazimangl.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelazimangl);

				TextBox textBoxazimangl = new TextBox();
				textBoxazimangl.Name = "textBoxazimangl";
				textBoxazimangl.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 74;
				textBoxazimangl.Location = new System.Drawing.Point(x, y);
				textBoxazimangl.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxazimangl);
				textBoxazimangl.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxazimangl);
					};

				Label labelazimptl = new Label();
				labelazimptl.Name = "labelazimptl";
				labelazimptl.Text = ResourceMgr.Instance.GetString("AzimuthMeasurePointLongitude");
				labelazimptl.AutoSize = true;
				labelazimptl.Refresh();
				x = 206;
				y = 102;
				labelazimptl.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelazimptl);

				TextBox textBoxazimptl = new TextBox();
				textBoxazimptl.Name = "textBoxazimptl";
				textBoxazimptl.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 99;
				textBoxazimptl.Location = new System.Drawing.Point(x, y);
				textBoxazimptl.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxazimptl);
				textBoxazimptl.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxazimptl);
					};

				Label labellatprjo = new Label();
				labellatprjo.Name = "labellatprjo";
				labellatprjo.Text = ResourceMgr.Instance.GetString("LatitudeProjectionOrigin");
				labellatprjo.AutoSize = true;
				labellatprjo.Refresh();
				x = 210;
				y = 127;
				labellatprjo.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labellatprjo);

				TextBox textBoxlatprjo = new TextBox();
				textBoxlatprjo.Name = "textBoxlatprjo";
				textBoxlatprjo.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 124;
				textBoxlatprjo.Location = new System.Drawing.Point(x, y);
				textBoxlatprjo.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxlatprjo);
				textBoxlatprjo.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxlatprjo);
					};

				Label labelfeast = new Label();
				labelfeast.Name = "labelfeast";
				labelfeast.Text = ResourceMgr.Instance.GetString("FalseEastingLabel");
				labelfeast.AutoSize = true;
				labelfeast.Refresh();
				x = 210;
				y = 152;
				labelfeast.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelfeast);

				TextBox textBoxfeast = new TextBox();
				textBoxfeast.Name = "textBoxfeast";
				textBoxfeast.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 149;
				textBoxfeast.Location = new System.Drawing.Point(x, y);
				textBoxfeast.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxfeast);
				textBoxfeast.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxfeast);
					};

				Label labelfnorth = new Label();
				labelfnorth.Name = "labelfnorth";
				labelfnorth.Text = ResourceMgr.Instance.GetString("FalseNorthingLabel");
				labelfnorth.AutoSize = true;
				labelfnorth.Refresh();
				x = 210;
				y = 177;
				labelfnorth.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelfnorth);

				TextBox textBoxfnorth = new TextBox();
				textBoxfnorth.Name = "textBoxfnorth";
				textBoxfnorth.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 174;
				textBoxfnorth.Location = new System.Drawing.Point(x, y);
				textBoxfnorth.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBoxfnorth);
				textBoxfnorth.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxfnorth);
					};

				this.SaveRadioToListOnTime("obqlazim");
				this.AssignValueToTextBoxOnTime(textBoxsfctrlin, "sfctrlin");
				this.AssignValueToTextBoxOnTime(textBoxazimangl, "azimangl");
				this.AssignValueToTextBoxOnTime(textBoxazimptl, "azimptl");
				this.AssignValueToTextBoxOnTime(textBoxlatprjo, "latprjo");
				this.AssignValueToTextBoxOnTime(textBoxfeast, "feast");
				this.AssignValueToTextBoxOnTime(textBoxfnorth, "fnorth");
			}
		}

		private void radioButtontransmer_CheckedChanged(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				this.LoadByPartForSPCS("Transverse Mercator");
				this.SaveRadioToListOnTime("transmer");
			}
		}

		private void radioButtonlambertc_CheckedChanged(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				this.LoadByPartForSPCS("Lambert Conformal Conic");
				this.SaveRadioToListOnTime("lambertc");
			}
		}

		/// <summary>
		/// Uses the same removal rule as LoadByPartForARCS, keyed on the spcs zone pair. Rows are
		/// spaced 25 pixels apart: row i has its label at y 52 + 25i and its box at y 49 + 25i, so
		/// i = 2 gives 102 and 99.
		/// </summary>
		private void LoadByPartForSPCS(string displayName)
		{
			List<string> removeControlsKey = new List<string>();
			for (int i = 0; i < this.panelParams.Controls.Count; i++)
			{
				Control c = this.panelParams.Controls[i];
				if (c is TextBox && c.Name != "textBoxspcszone" || c is Label && c.Name != "labelspcszone")
				{
					removeControlsKey.Add(c.Name);
				}
			}
			for (int i = 0; i < removeControlsKey.Count; i++)
			{
				this.DisposeParamControl(this.panelParams.Controls[removeControlsKey[i]]);
			}

			ProjectionType project = this._projects.GetProjectByDisplayName(displayName);
			for (int i = 0; i < project.Parameters.Count; i++)
			{
				Label label = new Label();
				label.Name = "label" + project.Parameters[i];
				label.Text = this._projects.GetParamDisplayName(project.Parameters[i]) + ResourceMgr.Instance.GetString("ColonSign");
				label.AutoSize = true;
				label.Refresh();
				int x = 210;
				int y = 24 + 28 + i * 25;
				label.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(label);

				TextBox textBox = new TextBox();
				textBox.Name = "textBox" + project.Parameters[i];
				textBox.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 426;
				y = 24 + 25 + i * 25;
				textBox.Location = new System.Drawing.Point(x, y);
				textBox.Size = new System.Drawing.Size(120, 20);
				this.panelParams.Controls.Add(textBox);
				textBox.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBox);
					};

				this.AssignValueToTextBoxOnTime(textBox, project.Parameters[i]);
			}
		}
		#endregion
		#region UPS_CUSTOMIZAED_PROPERTY_CODE
		/// <summary>
		/// UPS scale factor form: RemoveByKey takes out the stdparll1 pair left by the other form,
		/// doing nothing when it is absent. It then adds the sfprjorg pair in the same slot and
		/// records the choice.
		/// </summary>
		private void radioButtonsfprjorg_CheckedChangedUPS(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				this.panelParams.Controls.RemoveByKey("labelstdparll1");
				this.panelParams.Controls.RemoveByKey("textBoxstdparll1");
				Label labelsfprjorg = new Label();
				labelsfprjorg.Name = "labelsfprjorg";
				labelsfprjorg.Text = ResourceMgr.Instance.GetString("ScaleFactorAtProjectionOrigin") + ResourceMgr.Instance.GetString("ColonSign");
				labelsfprjorg.AutoSize = true;
				labelsfprjorg.Refresh();
				int x = 189;
				int y = 93;
				labelsfprjorg.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelsfprjorg);

				TextBox textBoxsfprjorg = new TextBox();
				textBoxsfprjorg.Name = "textBoxsfprjorg";
				textBoxsfprjorg.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 415;
				y = 90;
				textBoxsfprjorg.Location = new System.Drawing.Point(x, y);
				textBoxsfprjorg.Size = new System.Drawing.Size(130, 20);
				this.panelParams.Controls.Add(textBoxsfprjorg);
				textBoxsfprjorg.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxsfprjorg);
					};

				this.SaveRadioToListOnTime("sfprjorg");
				this.AssignValueToTextBoxOnTime(textBoxsfprjorg,"sfprjorg");
			}
		}

		/// <summary>
		/// UPS standard parallel form, the mirror of the handler above. Its pair is named
		/// stdparll1, so it maps to the row that AssignGeneralParamToList and ConvertListToXml use.
		/// </summary>
		private void radioButtonstdparll_CheckedChangedUPS(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				this.panelParams.Controls.RemoveByKey("labelsfprjorg");
				this.panelParams.Controls.RemoveByKey("textBoxsfprjorg");
				Label labelstdparll = new Label();
				labelstdparll.Name = "labelstdparll1";
				labelstdparll.Text = ResourceMgr.Instance.GetString("StandardParallel") + ResourceMgr.Instance.GetString("ColonSign");
				labelstdparll.AutoSize = true;
				labelstdparll.Refresh();
				int x = 189;
				int y = 93;
				labelstdparll.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelstdparll);

				TextBox textBoxstdparll = new TextBox();
				textBoxstdparll.Name = "textBoxstdparll1";
				textBoxstdparll.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 415;
				y = 90;
				textBoxstdparll.Location = new System.Drawing.Point(x, y);
				textBoxstdparll.Size = new System.Drawing.Size(130, 20);
				this.panelParams.Controls.Add(textBoxstdparll);
				textBoxstdparll.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxstdparll);
					};

				this.SaveRadioToListOnTime("stdparll");
				this.AssignValueToTextBoxOnTime(textBoxstdparll,"stdparll1");
			}
		}
		#endregion
		#region POLARST_CUSTOMIZAED_PROPERTY_CODE
		/// <summary>
		/// Polar stereographic scale factor form, laid out between svlong and feast. The polarst
		/// and ups radios share control names, but each layout attaches only its own handler, so
		/// only that one runs.
		/// </summary>
		private void radioButtonsfprjorg_CheckedChanged(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				this.panelParams.Controls.RemoveByKey("labelstdparll1");
				this.panelParams.Controls.RemoveByKey("textBoxstdparll1");
				Label labelsfprjorg = new Label();
				labelsfprjorg.Name = "labelsfprjorg";
				labelsfprjorg.Text = ResourceMgr.Instance.GetString("ScaleFactorAtProjectionOrigin") + ResourceMgr.Instance.GetString("ColonSign");
				labelsfprjorg.AutoSize = true;
				labelsfprjorg.Refresh();
				int x = 184;
				int y = 78;
				labelsfprjorg.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelsfprjorg);

				TextBox textBoxsfprjorg = new TextBox();
				textBoxsfprjorg.Name = "textBoxsfprjorg";
				textBoxsfprjorg.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 410;
				y = 70;
				textBoxsfprjorg.Location = new System.Drawing.Point(x, y);
				textBoxsfprjorg.Size = new System.Drawing.Size(130, 20);
				this.panelParams.Controls.Add(textBoxsfprjorg);
				textBoxsfprjorg.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxsfprjorg);
					};

				this.SaveRadioToListOnTime("sfprjorg");
				this.AssignValueToTextBoxOnTime(textBoxsfprjorg,"sfprjorg");
			}
		}

		/// <summary>
		/// Polar stereographic standard parallel form, the mirror of the handler above.
		/// </summary>
		private void radioButtonstdparll_CheckedChangedPolar(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				this.panelParams.Controls.RemoveByKey("labelsfprjorg");
				this.panelParams.Controls.RemoveByKey("textBoxsfprjorg");
				Label labelstdparll = new Label();
				labelstdparll.Name = "labelstdparll1";
				labelstdparll.Text = ResourceMgr.Instance.GetString("StandardParallel") + ResourceMgr.Instance.GetString("ColonSign");
				labelstdparll.AutoSize = true;
				labelstdparll.Refresh();
				int x = 245;
				int y = 78;
				labelstdparll.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelstdparll);

				TextBox textBoxstdparll = new TextBox();
				textBoxstdparll.Name = "textBoxstdparll1";
				textBoxstdparll.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 410;
				y = 70;
				textBoxstdparll.Location = new System.Drawing.Point(x, y);
				textBoxstdparll.Size = new System.Drawing.Size(130, 20);
				this.panelParams.Controls.Add(textBoxstdparll);
				textBoxstdparll.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxstdparll);
					};

				this.SaveRadioToListOnTime("stdparll");
				this.AssignValueToTextBoxOnTime(textBoxstdparll,"stdparll1");
			}
		}
		#endregion
		#region OBQMERC_CUSTOMIZAED_PROPERTY_CODE
		/// <summary>
		/// Oblique mercator point form: removes the azimuth pairs and the shared latprjo, feast and
		/// fnorth pairs, then rebuilds the four point pairs and the shared rows below them.
		/// sfctrlin and the radios stay from comboBoxEncodingType_SelectedIndexChanged.
		/// </summary>
		private void radioButtonobqlpt_CheckedChangedobqmerc(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				this.panelParams.Controls.RemoveByKey("labelazimangl");
				this.panelParams.Controls.RemoveByKey("textBoxazimangl");
				this.panelParams.Controls.RemoveByKey("labelazimptl");
				this.panelParams.Controls.RemoveByKey("textBoxazimptl");
				this.panelParams.Controls.RemoveByKey("labellatprjo");
				this.panelParams.Controls.RemoveByKey("textBoxlatprjo");
				this.panelParams.Controls.RemoveByKey("labelfeast");
				this.panelParams.Controls.RemoveByKey("textBoxfeast");
				this.panelParams.Controls.RemoveByKey("labelfnorth");
				this.panelParams.Controls.RemoveByKey("textBoxfnorth");
				Label labelobqllat1 = new Label();
				labelobqllat1.Name = "labelobqllat1";
				labelobqllat1.Text = ResourceMgr.Instance.GetString("ObliqueLineLatitude");
				labelobqllat1.AutoSize = true;
				labelobqllat1.Refresh();
				int x = 209;
				int y = 38;
				labelobqllat1.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelobqllat1);

				TextBox textBoxobqllat1 = new TextBox();
				textBoxobqllat1.Name = "textBoxobqllat1";
				textBoxobqllat1.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 436;
				y = 35;
				textBoxobqllat1.Location = new System.Drawing.Point(x, y);
				textBoxobqllat1.Size = new System.Drawing.Size(115, 20);
				this.panelParams.Controls.Add(textBoxobqllat1);
				textBoxobqllat1.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxobqllat1);
					};

				Label labelobqllong1 = new Label();
				labelobqllong1.Name = "labelobqllong1";
				labelobqllong1.Text = ResourceMgr.Instance.GetString("ObliqueLineLongitude");
				labelobqllong1.AutoSize = true;
				labelobqllong1.Refresh();
				x = 209;
				y = 63;
				labelobqllong1.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelobqllong1);

				TextBox textBoxobqllong1 = new TextBox();
				textBoxobqllong1.Name = "textBoxobqllong1";
				textBoxobqllong1.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 436;
				y = 60;
				textBoxobqllong1.Location = new System.Drawing.Point(x, y);
				textBoxobqllong1.Size = new System.Drawing.Size(115, 20);
				this.panelParams.Controls.Add(textBoxobqllong1);
				textBoxobqllong1.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxobqllong1);
					};

				Label labelobqllat2 = new Label();
				labelobqllat2.Name = "labelobqllat2";
				labelobqllat2.Text = ResourceMgr.Instance.GetString("ObliqueLineLatitude");
				labelobqllat2.AutoSize = true;
				labelobqllat2.Refresh();
				x = 209;
				y = 88;
				labelobqllat2.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelobqllat2);

				TextBox textBoxobqllat2 = new TextBox();
				textBoxobqllat2.Name = "textBoxobqllat2";
				textBoxobqllat2.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 436;
				y = 85;
				textBoxobqllat2.Location = new System.Drawing.Point(x, y);
				textBoxobqllat2.Size = new System.Drawing.Size(115, 20);
				this.panelParams.Controls.Add(textBoxobqllat2);
				textBoxobqllat2.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxobqllat2);
					};

				Label labelobqllong2 = new Label();
				labelobqllong2.Name = "labelobqllong2";
				labelobqllong2.Text = ResourceMgr.Instance.GetString("ObliqueLineLongitude");
				labelobqllong2.AutoSize = true;
				labelobqllong2.Refresh();
				x = 209;
				y = 113;
				labelobqllong2.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelobqllong2);

				TextBox textBoxobqllong2 = new TextBox();
				textBoxobqllong2.Name = "textBoxobqllong2";
				textBoxobqllong2.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 436;
				y = 110;
				textBoxobqllong2.Location = new System.Drawing.Point(x, y);
				textBoxobqllong2.Size = new System.Drawing.Size(115, 20);
				this.panelParams.Controls.Add(textBoxobqllong2);
				textBoxobqllong2.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxobqllong2);
					};

				Label labellatprjo = new Label();
				labellatprjo.Name = "labellatprjo";
				labellatprjo.Text = ResourceMgr.Instance.GetString("LatitudeProjectionOrigin");
				labellatprjo.AutoSize = true;
				labellatprjo.Refresh();
				x = 209;
				y = 138;
				labellatprjo.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labellatprjo);

				TextBox textBoxlatprjo = new TextBox();
				textBoxlatprjo.Name = "textBoxlatprjo";
				textBoxlatprjo.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 436;
				y = 135;
				textBoxlatprjo.Location = new System.Drawing.Point(x, y);
				textBoxlatprjo.Size = new System.Drawing.Size(115, 20);
				this.panelParams.Controls.Add(textBoxlatprjo);
				textBoxlatprjo.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxlatprjo);
					};

				Label labelfeast = new Label();
				labelfeast.Name = "labelfeast";
				labelfeast.Text = ResourceMgr.Instance.GetString("FalseEastingLabel");
				labelfeast.AutoSize = true;
				labelfeast.Refresh();
				x = 209;
				y = 160;
				labelfeast.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelfeast);

				TextBox textBoxfeast = new TextBox();
				textBoxfeast.Name = "textBoxfeast";
				textBoxfeast.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 436;
				y = 157;
				textBoxfeast.Location = new System.Drawing.Point(x, y);
				textBoxfeast.Size = new System.Drawing.Size(115, 20);
				this.panelParams.Controls.Add(textBoxfeast);
				textBoxfeast.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxfeast);
					};

				Label labelfnorth = new Label();
				labelfnorth.Name = "labelfnorth";
				labelfnorth.Text = ResourceMgr.Instance.GetString("FalseNorthingLabel");
				labelfnorth.AutoSize = true;
				labelfnorth.Refresh();
				x = 209;
				y = 185;
				labelfnorth.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelfnorth);

				TextBox textBoxfnorth = new TextBox();
				textBoxfnorth.Name = "textBoxfnorth";
				textBoxfnorth.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 436;
				y = 180;
				textBoxfnorth.Location = new System.Drawing.Point(x, y);
				textBoxfnorth.Size = new System.Drawing.Size(115, 20);
				this.panelParams.Controls.Add(textBoxfnorth);
				textBoxfnorth.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxfnorth);
					};

				this.SaveRadioToListOnTime("obqlpt");
				this.AssignValueToTextBoxOnTime(textBoxobqllat1, "obqllat1");
				this.AssignValueToTextBoxOnTime(textBoxobqllong1, "obqllong1");
				this.AssignValueToTextBoxOnTime(textBoxobqllat2, "obqllat2");
				this.AssignValueToTextBoxOnTime(textBoxobqllong2, "obqllong2");
				this.AssignValueToTextBoxOnTime(textBoxlatprjo, "latprjo");
				this.AssignValueToTextBoxOnTime(textBoxfeast, "feast");
				this.AssignValueToTextBoxOnTime(textBoxfnorth, "fnorth");
			}
		}

		/// <summary>
		/// Oblique mercator azimuth form: removes the point pairs and the shared rows, then
		/// rebuilds azimangl, azimptl and the shared rows below them. It records obqlazim and loads
		/// the stored values.
		/// </summary>
		private void radioButtonobqlazim_CheckedChangedobqmerc(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				this.panelParams.Controls.RemoveByKey("labelobqllat1");
				this.panelParams.Controls.RemoveByKey("textBoxobqllat1");
				this.panelParams.Controls.RemoveByKey("labelobqllong1");
				this.panelParams.Controls.RemoveByKey("textBoxobqllong1");
				this.panelParams.Controls.RemoveByKey("labelobqllat2");
				this.panelParams.Controls.RemoveByKey("textBoxobqllat2");
				this.panelParams.Controls.RemoveByKey("labelobqllong2");
				this.panelParams.Controls.RemoveByKey("textBoxobqllong2");
				this.panelParams.Controls.RemoveByKey("labellatprjo");
				this.panelParams.Controls.RemoveByKey("textBoxlatprjo");
				this.panelParams.Controls.RemoveByKey("labelfeast");
				this.panelParams.Controls.RemoveByKey("textBoxfeast");
				this.panelParams.Controls.RemoveByKey("labelfnorth");
				this.panelParams.Controls.RemoveByKey("textBoxfnorth");
				Label labelazimangl = new Label();
				labelazimangl.Name = "labelazimangl";
				labelazimangl.Text = ResourceMgr.Instance.GetString("AzimuthalAngle");
				labelazimangl.AutoSize = true;
				labelazimangl.Refresh();
				int x = 209;
				int y = 43;
				labelazimangl.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelazimangl);

				TextBox textBoxazimangl = new TextBox();
				textBoxazimangl.Name = "textBoxazimangl";
				textBoxazimangl.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 436;
				y = 40;
				textBoxazimangl.Location = new System.Drawing.Point(x, y);
				textBoxazimangl.Size = new System.Drawing.Size(115, 20);
				this.panelParams.Controls.Add(textBoxazimangl);
				textBoxazimangl.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxazimangl);
					};

				Label labelazimptl = new Label();
				labelazimptl.Name = "labelazimptl";
				labelazimptl.Text = ResourceMgr.Instance.GetString("AzimuthMeasurePointLongitude");
				labelazimptl.AutoSize = true;
				labelazimptl.Refresh();
				x = 209;
				y = 73;
				labelazimptl.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelazimptl);

				TextBox textBoxazimptl = new TextBox();
				textBoxazimptl.Name = "textBoxazimptl";
				textBoxazimptl.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 436;
				y = 70;
				textBoxazimptl.Location = new System.Drawing.Point(x, y);
				textBoxazimptl.Size = new System.Drawing.Size(115, 20);
				this.panelParams.Controls.Add(textBoxazimptl);
				textBoxazimptl.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxazimptl);
					};

				Label labellatprjo = new Label();
				labellatprjo.Name = "labellatprjo";
				labellatprjo.Text = ResourceMgr.Instance.GetString("LatitudeProjectionOrigin");
				labellatprjo.AutoSize = true;
				labellatprjo.Refresh();
				x = 209;
				y = 103;
				labellatprjo.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labellatprjo);

				TextBox textBoxlatprjo = new TextBox();
				textBoxlatprjo.Name = "textBoxlatprjo";
				textBoxlatprjo.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 436;
				y = 100;
				textBoxlatprjo.Location = new System.Drawing.Point(x, y);
				textBoxlatprjo.Size = new System.Drawing.Size(115, 20);
				this.panelParams.Controls.Add(textBoxlatprjo);
				textBoxlatprjo.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxlatprjo);
					};

				Label labelfeast = new Label();
				labelfeast.Name = "labelfeast";
				labelfeast.Text = ResourceMgr.Instance.GetString("FalseEastingLabel");
				labelfeast.AutoSize = true;
				labelfeast.Refresh();
				x = 209;
				y = 133;
				labelfeast.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelfeast);

				TextBox textBoxfeast = new TextBox();
				textBoxfeast.Name = "textBoxfeast";
				textBoxfeast.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 436;
				y = 130;
				textBoxfeast.Location = new System.Drawing.Point(x, y);
				textBoxfeast.Size = new System.Drawing.Size(115, 20);
				this.panelParams.Controls.Add(textBoxfeast);
				textBoxfeast.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxfeast);
					};

				Label labelfnorth = new Label();
				labelfnorth.Name = "labelfnorth";
				labelfnorth.Text = ResourceMgr.Instance.GetString("FalseNorthingLabel");
				labelfnorth.AutoSize = true;
				labelfnorth.Refresh();
				x = 209;
				y = 163;
				labelfnorth.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelfnorth);

				TextBox textBoxfnorth = new TextBox();
				textBoxfnorth.Name = "textBoxfnorth";
				textBoxfnorth.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 436;
				y = 160;
				textBoxfnorth.Location = new System.Drawing.Point(x, y);
				textBoxfnorth.Size = new System.Drawing.Size(115, 20);
				this.panelParams.Controls.Add(textBoxfnorth);
				textBoxfnorth.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxfnorth);
					};

				this.SaveRadioToListOnTime("obqlazim");
				this.AssignValueToTextBoxOnTime(textBoxazimangl, "azimangl");
				this.AssignValueToTextBoxOnTime(textBoxazimptl, "azimptl");
				this.AssignValueToTextBoxOnTime(textBoxlatprjo, "latprjo");
				this.AssignValueToTextBoxOnTime(textBoxfeast, "feast");
				this.AssignValueToTextBoxOnTime(textBoxfnorth, "fnorth");
			}
		}
		#endregion
		#region mercator
		/// <summary>
		/// Mercator scale factor at the equator form: replaces the stdparll1 pair with an sfequat
		/// pair in the same slot at the top of the panel and records the choice.
		/// </summary>
		private void radioButtonsfequat_CheckedChangedmercator(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;

			if (rb.Checked)
			{
				this.panelParams.Controls.RemoveByKey("labelstdparll1");
				this.panelParams.Controls.RemoveByKey("textBoxstdparll1");
				Label labelsfequat = new Label();
				labelsfequat.Name = "labelsfequat";
				labelsfequat.Text = ResourceMgr.Instance.GetString("ScaleFacotrAtEquator") + ResourceMgr.Instance.GetString("ColonSign");
				labelsfequat.AutoSize = true;
				labelsfequat.Refresh();
				int x = 195;
				int y = 15;
				labelsfequat.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelsfequat);

				TextBox textBoxsfequat = new TextBox();
				textBoxsfequat.Name = "textBoxsfequat";
				textBoxsfequat.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 402;
				y = 11;
				textBoxsfequat.Location = new System.Drawing.Point(x, y);
				textBoxsfequat.Size = new System.Drawing.Size(130, 20);
				this.panelParams.Controls.Add(textBoxsfequat);
				textBoxsfequat.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxsfequat);
					};

				this.SaveRadioToListOnTime("sfequat");
				this.AssignValueToTextBoxOnTime(textBoxsfequat, "sfequat");
			}
		}

		/// <summary>
		/// Mercator standard parallel form, the mirror of the handler above.
		/// </summary>
		private void radioButtonstdparll_CheckedChangedmercator(object sender, EventArgs e)
		{
			RadioButton rb = sender as RadioButton;
			if (rb.Checked)
			{
				this.panelParams.Controls.RemoveByKey("labelsfequat");
				this.panelParams.Controls.RemoveByKey("textBoxsfequat");
				Label labelstdparll = new Label();
				labelstdparll.Name = "labelstdparll1";
				labelstdparll.Text = ResourceMgr.Instance.GetString("StandardParallel") + ResourceMgr.Instance.GetString("ColonSign");
				labelstdparll.AutoSize = true;
				labelstdparll.Refresh();
				int x = 195;
				int y = 15;
				labelstdparll.Location = new System.Drawing.Point(x, y);
				this.panelParams.Controls.Add(labelstdparll);

				TextBox textBoxstdparll = new TextBox();
				textBoxstdparll.Name = "textBoxstdparll1";
				textBoxstdparll.Enter += new EventHandler(this.param_DescriptorEvent);
				x = 402;
				y = 11;
				textBoxstdparll.Location = new System.Drawing.Point(x, y);
				textBoxstdparll.Size = new System.Drawing.Size(130, 20);
				this.panelParams.Controls.Add(textBoxstdparll);
				textBoxstdparll.TextChanged += delegate(object obj, EventArgs arg)
					{
						this.SaveChangeToProjectionParamListOnTime(textBoxstdparll);
					};

				this.SaveRadioToListOnTime("stdparll");
				this.AssignValueToTextBoxOnTime(textBoxstdparll, "stdparll1");
			}
		}
		#endregion
		#endregion

		/// <summary>
		/// Stores a parameter box in the projection rows of the current entry. Every run-time box
		/// routes here from its TextChanged delegate.
		/// </summary>
		private void SaveChangeToProjectionParamListOnTime(Control control)
		{
			planarBindType bind = this._planars[this._Position];
			this.SaveChangeToParamListOnTime(control, bind.Param);
		}

		/// <summary>
		/// The row name is the control name minus textBox. An existing row is updated in place, so
		/// its position in the list is kept; a new name is appended. Typing 500000 into
		/// textBoxfeast sets the feast row's value to 500000, creating that row if it was missing.
		/// </summary>
		private void SaveChangeToParamListOnTime(Control control, List<List<string>> param)
		{
			string paramName = control.Name.Replace("textBox", string.Empty);
			int index = this.IndexOfParamName(param, paramName);
			if (-1 != index)
			{
				param[index][1] = control.Text;
			}
			else
			{
				param.Add(new List<string>(new string[] { paramName, control.Text }));
			}
		}

		/// <summary>
		/// Keeps a single choice row on the current entry, updating it in place when present.
		/// ConvertListToXml and AssignCheckToRadioButton read this row.
		/// </summary>
		private void SaveRadioToListOnTime(string choiceName)
		{
			planarBindType bind = this._planars[this._Position];
			int index = this.IndexOfParamName(bind.Param, "choice");
			if (-1 != index)
			{
				bind.Param[index][1] = choiceName;
			}
			else
			{
				bind.Param.Add(new List<string>(new string[] { "choice", choiceName }));
			}
		}

		/// <summary>
		/// Sets the control text from the current entry's row of that name. A missing row leaves
		/// the text untouched rather than blanking it.
		/// </summary>
		private void AssignValueToTextBoxOnTime(Control control, string paramName)
		{
			planarBindType bind = this._planars[this._Position];
			int index = this.IndexOfParamName(bind.Param, paramName);
			if (-1 != index)
			{
				control.Text = bind.Param[index][1];
			}
		}
	}
}
