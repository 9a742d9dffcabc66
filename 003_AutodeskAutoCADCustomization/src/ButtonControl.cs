/*
 * Shows a scrollable grid of button images and a preview of the selected one, and reports user
 * actions to listeners through OnEvent. An ImageList and a matching list of resource ids come in
 * through SetImageList. The grid's item index is used directly as an index into that id list, so
 * both lists must be in the same order. A grid click, SetCurrent and SetNewImage all select
 * through selectItem, which loads the bitmap from BitmapCache and fills the preview. Each raised
 * event carries the selected id, the macro and resolver stored by the last four-argument
 * SetCurrent, and the size choice read from the radio buttons.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization {
    public class ButtonControl : System.Windows.Forms.UserControl {
        /// <summary>
        /// Holds the last constructed control and is exposed through Instance; each new
        /// ButtonControl overwrites it.
        /// </summary>
        private static ButtonControl m_instance;
        /// <summary>
        /// Target size for the preview image, passed to BitmapManipulator.MakeTransparentBitmapCopy
        /// before the result goes into pictureBox.
        /// </summary>
        private Size kDisplaySize = new Size(64, 64);
        private Autodesk.Internal.Windows.ControlToolTip toolTip1 = new Autodesk.Internal.Windows.ControlToolTip();

        #region Private variables

        private object m_macro;
        private CustomizationSection m_resolver;

        /// <summary>
        /// Index into m_resourceIds of the current selection, or -1 when nothing is selected.
        /// </summary>
        private int m_selected;
        private System.Windows.Forms.ImageList m_imageList;
        /// <summary>
        /// Resource ids in the same order as m_imageList, so entry n names image n in the grid.
        /// </summary>
        private System.Collections.ArrayList m_resourceIds;

        #endregion // Private variables

        #region Control variables

        private System.Windows.Forms.Button buttonEdit;
        private System.Windows.Forms.RadioButton radioButtonLarge;
        private System.Windows.Forms.RadioButton radioButtonSmall;
        private System.Windows.Forms.PictureBox pictureBox;
        private System.ComponentModel.Container components = null;
        private System.Windows.Forms.RadioButton radioButtonBoth;
        private System.Windows.Forms.Label nameName;
        private System.Windows.Forms.Button buttonExport;
        private System.Windows.Forms.Label nameLabel;
        private System.Windows.Forms.GroupBox groupBox1;
        private AutoCAD.Customization.ImageSelectorScroll imageSelectorScroll;

        #endregion // Control variables
        public ButtonControl() {
            m_instance = this;
            InitializeComponent();

            // Setting both colours to the control's own back colour makes the grid background and
            // its hover cell blend with the surrounding panel.
            imageSelectorScroll.ImageSelector.BackgroundColor = this.BackColor;
            imageSelectorScroll.ImageSelector.BackgroundOverColor = this.BackColor;
            imageSelectorScroll.ImageSelector.ItemClick += new Autodesk.AutoCAD.Customization.ImageSelectorEventHandler(this.OnItemClicked);
            m_selected = -1;

            System.ComponentModel.ComponentResourceManager rm =
                new System.ComponentModel.ComponentResourceManager(typeof(ButtonControl));
            // One localized tooltip string is shared by the group box and all three size radio
            // buttons.
            String toolTipText = rm.GetString("groupBox.Tooltip");
            toolTip1.SetToolTip(groupBox1, toolTipText);
            toolTip1.SetToolTip(this.radioButtonLarge, toolTipText);
            toolTip1.SetToolTip(this.radioButtonSmall, toolTipText);
            toolTip1.SetToolTip(this.radioButtonBoth, toolTipText);
        }

        #region Public properties
        // This singleton instance is used only for the scripting interface.
        public static ButtonControl Instance {
            get {
                return m_instance;
            }
        }
        #endregion

        protected override void Dispose(bool disposing) {
            // Cleared when this control is the current instance so Instance never hands out a disposed control.
            if (m_instance == this)
                m_instance = null;
            if (disposing) {
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ButtonControl));
            this.radioButtonBoth = new System.Windows.Forms.RadioButton();
            this.pictureBox = new System.Windows.Forms.PictureBox();
            this.radioButtonSmall = new System.Windows.Forms.RadioButton();
            this.radioButtonLarge = new System.Windows.Forms.RadioButton();
            this.buttonEdit = new System.Windows.Forms.Button();
            this.nameName = new System.Windows.Forms.Label();
            this.buttonExport = new System.Windows.Forms.Button();
            this.nameLabel = new System.Windows.Forms.Label();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.imageSelectorScroll = new Autodesk.AutoCAD.Customization.ImageSelectorScroll();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // radioButtonBoth
            // 
            this.radioButtonBoth.Checked = true;
            resources.ApplyResources(this.radioButtonBoth, "radioButtonBoth");
            this.radioButtonBoth.Name = "radioButtonBoth";
            this.radioButtonBoth.TabStop = true;
            // 
            // pictureBox
            // 
            resources.ApplyResources(this.pictureBox, "pictureBox");
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.TabStop = false;
            // 
            // radioButtonSmall
            // 
            resources.ApplyResources(this.radioButtonSmall, "radioButtonSmall");
            this.radioButtonSmall.Name = "radioButtonSmall";
            // 
            // radioButtonLarge
            // 
            resources.ApplyResources(this.radioButtonLarge, "radioButtonLarge");
            this.radioButtonLarge.Name = "radioButtonLarge";
            this.radioButtonLarge.TabStop = true;
            // 
            // buttonEdit
            // 
            resources.ApplyResources(this.buttonEdit, "buttonEdit");
            this.buttonEdit.Name = "buttonEdit";
            this.buttonEdit.Click += new System.EventHandler(this.buttonEdit_Click);
            // 
            // nameName
            // 
            resources.ApplyResources(this.nameName, "nameName");
            this.nameName.Name = "nameName";
            // 
            // buttonExport
            // 
            resources.ApplyResources(this.buttonExport, "buttonExport");
            this.buttonExport.Name = "buttonExport";
            this.buttonExport.Click += new System.EventHandler(this.buttonExport_Click);
            // 
            // nameLabel
            // 
            this.nameLabel.AutoEllipsis = true;
            resources.ApplyResources(this.nameLabel, "nameLabel");
            this.nameLabel.MaximumSize = new System.Drawing.Size(155, 70);
            this.nameLabel.Name = "nameLabel";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.radioButtonLarge);
            this.groupBox1.Controls.Add(this.radioButtonSmall);
            this.groupBox1.Controls.Add(this.radioButtonBoth);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // imageSelectorScroll
            // 
            resources.ApplyResources(this.imageSelectorScroll, "imageSelectorScroll");
            this.imageSelectorScroll.Cursor = System.Windows.Forms.Cursors.Default;
            this.imageSelectorScroll.ImageList = null;
            this.imageSelectorScroll.Name = "imageSelectorScroll";
            // 
            // ButtonControl
            // 
            this.Controls.Add(this.nameLabel);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.buttonExport);
            this.Controls.Add(this.nameName);
            this.Controls.Add(this.imageSelectorScroll);
            this.Controls.Add(this.pictureBox);
            this.Controls.Add(this.buttonEdit);
            this.Name = "ButtonControl";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        #region OnEvent
        public event Autodesk.AutoCAD.Customization.ButtonControlEventHandler OnEvent;
        #endregion

        #region Private methods

        /// <summary>
        /// Resets to the no-selection state: empty preview, m_selected -1, and Edit and Export
        /// disabled so they cannot raise events for an empty id.
        /// </summary>
        private void clearItem() {
            pictureBox.Image = null;
            nameLabel.Text = "";
            m_selected = -1;
            buttonEdit.Enabled = false;
            buttonExport.Enabled = false;
        }

        private void selectItem(int i) {
            m_selected = i;
            // The buttons are enabled only when the cache returns an image; a null image leaves
            // them in their previous state and empties the preview.
            Bitmap image = BitmapCache.GetImage(selectedResourceId(), true, false);
            if (image != null) {
                buttonEdit.Enabled = true;
                buttonExport.Enabled = true;
                image = BitmapManipulator.MakeTransparentBitmapCopy(image, kDisplaySize);
            }
            // The previous preview is disposed after the swap, unless it is the same object, so
            // changing the selection does not keep old bitmaps alive.
            Image oldImage = pictureBox.Image;
            pictureBox.Image = image;
            if (oldImage != null && oldImage != image)
                oldImage.Dispose();
            nameLabel.Text = selectedResourceId();
        }

        /// <summary>
        /// Used by ImageSelector for its tooltip; an index outside the id list, such as an empty
        /// cell past the last image, gives null.
        /// </summary>
        internal String getImageName(int index) {
            if (index >= 0 && index < m_resourceIds.Count) {
                return ((String)m_resourceIds[index]);
            }
            return null;
        }
        #endregion

        #region Private properties

        /// <summary>
        /// Returns String.Empty rather than null when nothing is selected, so events and nameLabel
        /// get a string in every case.
        /// </summary>
        private String selectedResourceId() {
            if (-1 != m_selected) {
                return (String)(m_resourceIds[m_selected]);
            }
            return String.Empty;
        }

        private void triggerEvent(Autodesk.AutoCAD.Customization.ButtonControlAction action) {
            if (OnEvent != null) {
                // Both counts as small and as large: with radioButtonBoth checked the event gets
                // small=true and large=true; with only Large checked it gets small=false and
                // large=true.
                bool small = radioButtonBoth.Checked || radioButtonSmall.Checked;
                bool large = radioButtonBoth.Checked || radioButtonLarge.Checked;
                OnEvent(this, new Autodesk.AutoCAD.Customization.ButtonControlEventArgs(action, selectedResourceId(), m_macro, m_resolver, small, large));
            }
        }
        #endregion

        #region Event Handlers

        /// <summary>
        /// A grid click updates the preview and also notifies listeners, whereas SetCurrent only
        /// updates the preview.
        /// </summary>
        private void OnItemClicked(object sender, ImageSelectorEventArgs e) {
            selectItem(e.SelectedItem);
            triggerEvent(ButtonControlAction.IconSelected);
        }

        private void buttonEdit_Click(object sender, System.EventArgs e) {
            triggerEvent(ButtonControlAction.EditButton);
        }

        private void buttonExport_Click(object sender, System.EventArgs e) {
            triggerEvent(ButtonControlAction.ExportButton);
        }
        #endregion

        #region Public methods

        /// <summary>
        /// The id list must line up with the image list; handing the list to imageSelectorScroll
        /// re-initializes and re-lays out the grid.
        /// </summary>
        public void SetImageList(ImageList imageList, ArrayList resourceIds) {
            m_imageList = imageList;
            m_resourceIds = resourceIds;
            imageSelectorScroll.ImageList = m_imageList;
        }

        /// <summary>
        /// Stores macro and resolver first so later events carry them. It then tries the id that
        /// matches MainForm.IsUsingSmallImage and falls back to the other size. If neither id
        /// resolves, the second call leaves the selection cleared. No event is raised.
        /// </summary>
        public void SetCurrent(CustomizationSection resolver, object macro, string resourceIdSmall, string resourceIdLarge) {
            // Make sure all icons are in image list
            MainForm.mainTab.InitializeButtonControlImages();

            m_macro = macro;
            m_resolver = resolver;
            if ( !SetCurrent(resolver, MainForm.IsUsingSmallImage ? resourceIdSmall : resourceIdLarge) )
                SetCurrent(resolver, MainForm.IsUsingSmallImage ? resourceIdLarge : resourceIdSmall);
        }

        /// <summary>
        /// Looks up the id as given, then its resolver-decorated form; m_resourceIds must already
        /// be set. On a miss the selection is cleared and false is returned.
        /// </summary>
        public bool SetCurrent(CustomizationSection resolver, string resourceId) {
            // Make sure all icons are in image list
            MainForm.mainTab.InitializeButtonControlImages();

            int index = m_resourceIds.IndexOf(resourceId);
            if (-1 < index) {
                selectItem(index);
                return true;
            }
            if (resolver != null) {
                index = m_resourceIds.IndexOf(MainForm.decoratedName(resourceId, resolver));
                if (-1 < index) {
                    selectItem(index);
                    return true;
                }
            }
            clearItem();
            return false;
        }

        /// <summary>
        /// Selects by exact id only, with no resolver fallback, and raises IconSelected; an unknown
        /// path leaves the current selection unchanged.
        /// </summary>
        public void SetNewImage(string path) {
            int index = m_resourceIds.IndexOf(path);
            if (-1 < index) {
                selectItem(index);
                triggerEvent(ButtonControlAction.IconSelected);
            }
        }

        /// <summary>
        /// Same rule as triggerEvent: Both implies Small and Large.
        /// </summary>
        public bool Small {
            get { return (radioButtonSmall.Checked || radioButtonBoth.Checked); }
        }

        public bool Large {
            get { return (radioButtonLarge.Checked || radioButtonBoth.Checked); }
        }
        #endregion

        public void enableEditButton(bool enable) {
            buttonEdit.Enabled = enable;
        }
    }
}
