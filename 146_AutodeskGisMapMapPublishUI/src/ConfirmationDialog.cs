/*
 * A modal form that asks the user to confirm deleting, moving or renaming a resource or folder
 * that other resources refer to. The caller sets ResourceOrFolder, Operation, ResourceName and
 * MultipleWarnings, then calls ShowDialog. ShowDialog hides the link label and shrinks the form,
 * counts the referencing resources, and builds localized string keys from the item kind, the
 * operation and the count. It then formats the texts, grows the description label to fit, and
 * shows the form. It returns Yes without showing anything when nothing refers to a resource, and
 * Abort when no item is set or the lookup fails.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Autodesk.MapGuide.Studio.Site;

namespace Autodesk.Gis.Map.MapPublish.UI
{
	/// <summary>
	/// Summary description for ConfirmationDialog.
	/// </summary>
	public class ConfirmationDialog : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label labelDescription;
		/// <summary>
		/// Designer position of the Yes button, which MultipleWarnings restores after moving Yes
		/// into the Yes-to-all slot.
		/// </summary>
		private System.Drawing.Point YesButtonLocation;

		private System.Windows.Forms.PictureBox warningIcon;
		private System.Windows.Forms.Panel panelBottomHalf;
		private System.Windows.Forms.Label labelQuestion;
		private System.Windows.Forms.Button buttonYesToAll;
		private System.Windows.Forms.Button buttonYes;
		private System.Windows.Forms.Button buttonNo;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.LinkLabel linkLabelMoreInformation;

		/// <summary>
		/// Holds either a ResourceInfo or a FolderInfo; while it stays null, ShowDialog returns
		/// Abort.
		/// </summary>
		private object info = null;
		private OperationType operation;
		private string resourceName;
		private bool multipleWarnings = true;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public ConfirmationDialog()
		{
			// Required for Windows Form Designer support
			InitializeComponent();

			// This must come after InitializeComponent, because the resources applied there set
			// the button's location.
			YesButtonLocation = buttonYes.Location;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}

			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ConfirmationDialog));
			this.labelDescription = new System.Windows.Forms.Label();
			this.linkLabelMoreInformation = new System.Windows.Forms.LinkLabel();
			this.warningIcon = new System.Windows.Forms.PictureBox();
			this.panelBottomHalf = new System.Windows.Forms.Panel();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.buttonNo = new System.Windows.Forms.Button();
			this.buttonYes = new System.Windows.Forms.Button();
			this.buttonYesToAll = new System.Windows.Forms.Button();
			this.labelQuestion = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.warningIcon)).BeginInit();
			this.panelBottomHalf.SuspendLayout();
			this.SuspendLayout();
			// 
			// labelDescription
			// 
			resources.ApplyResources(this.labelDescription, "labelDescription");
			this.labelDescription.Name = "labelDescription";
			// 
			// linkLabelMoreInformation
			// 
			resources.ApplyResources(this.linkLabelMoreInformation, "linkLabelMoreInformation");
			this.linkLabelMoreInformation.LinkColor = System.Drawing.SystemColors.HotTrack;
			this.linkLabelMoreInformation.Name = "linkLabelMoreInformation";
			this.linkLabelMoreInformation.TabStop = true;
			this.linkLabelMoreInformation.VisitedLinkColor = System.Drawing.SystemColors.HotTrack;
			this.linkLabelMoreInformation.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelMoreInformation_LinkClicked);
			// 
			// warningIcon
			// 
			resources.ApplyResources(this.warningIcon, "warningIcon");
			this.warningIcon.Name = "warningIcon";
			this.warningIcon.TabStop = false;
			// 
			// panelBottomHalf
			// 
			this.panelBottomHalf.Controls.Add(this.buttonCancel);
			this.panelBottomHalf.Controls.Add(this.buttonNo);
			this.panelBottomHalf.Controls.Add(this.buttonYes);
			this.panelBottomHalf.Controls.Add(this.buttonYesToAll);
			this.panelBottomHalf.Controls.Add(this.labelQuestion);
			resources.ApplyResources(this.panelBottomHalf, "panelBottomHalf");
			this.panelBottomHalf.Name = "panelBottomHalf";
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.buttonCancel, "buttonCancel");
			this.buttonCancel.Name = "buttonCancel";
			// 
			// buttonNo
			// 
			this.buttonNo.DialogResult = System.Windows.Forms.DialogResult.No;
			resources.ApplyResources(this.buttonNo, "buttonNo");
			this.buttonNo.Name = "buttonNo";
			// 
			// buttonYes
			// 
			this.buttonYes.DialogResult = System.Windows.Forms.DialogResult.Yes;
			resources.ApplyResources(this.buttonYes, "buttonYes");
			this.buttonYes.Name = "buttonYes";
			// 
			// buttonYesToAll
			// 
			this.buttonYesToAll.DialogResult = System.Windows.Forms.DialogResult.OK;
			resources.ApplyResources(this.buttonYesToAll, "buttonYesToAll");
			this.buttonYesToAll.Name = "buttonYesToAll";
			// 
			// labelQuestion
			// 
			resources.ApplyResources(this.labelQuestion, "labelQuestion");
			this.labelQuestion.Name = "labelQuestion";
			// 
			// ConfirmationDialog
			// 
			this.AcceptButton = this.buttonYes;
			resources.ApplyResources(this, "$this");
			this.CancelButton = this.buttonCancel;
			this.Controls.Add(this.panelBottomHalf);
			this.Controls.Add(this.warningIcon);
			this.Controls.Add(this.linkLabelMoreInformation);
			this.Controls.Add(this.labelDescription);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ConfirmationDialog";
			this.ShowInTaskbar = false;
			((System.ComponentModel.ISupportInitialize)(this.warningIcon)).EndInit();
			this.panelBottomHalf.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		[DefaultValue(null)]
		[Browsable (false)]
		public object ResourceOrFolder
		{
			get{return info;}
			// Any other value, null included, throws ArgumentException, so once an item is set it
			// cannot be cleared back to null.
			set{	if (value is ResourceInfo || value is FolderInfo)
                    info = value;
				else
					throw new ArgumentException();
			}
		}

		[DefaultValue(ConfirmationDialog.OperationType.Delete)]
		[Browsable (false)]
		public OperationType Operation
		{
			get{return operation;}
			set{operation = value;}
		}

		[Browsable (false)]
		[DefaultValue ("")]
		public string ResourceName
		{
			get{return resourceName;}
			set{resourceName=value;}
		}

		[DefaultValue (true)]
		[Browsable (false)]
		public bool MultipleWarnings
		{
			get{return multipleWarnings;}
			set
			{
				multipleWarnings = value;
				buttonYesToAll.Visible = multipleWarnings;
				// When Yes to all is hidden, Yes moves into its place so no gap is left.
				if(!multipleWarnings)
				{
					this.buttonYes.Location = this.buttonYesToAll.Location;
				}
				else
				{
					buttonYes.Location = YesButtonLocation;
				}
			}
		}

		public new DialogResult ShowDialog()
		{
			return ShowDialog(null);
		}

		public new DialogResult ShowDialog(IWin32Window owner)
		{	if (ResourceOrFolder!=null)
			{	linkLabelMoreInformation.Visible =false;
				// The panel moves up to where the hidden link label started, and the client height
				// is cut to the panel's bottom to remove that space.
				panelBottomHalf.Top = linkLabelMoreInformation.Location.Y;
				ClientSize = new Size(ClientSize.Width, panelBottomHalf.Bottom);

				// Folders skip the reference lookup and count as 1, so a folder always gets the
				// dialog.
				int referencingResourcesCount = 1; //by default, operate on a folder
				if (ResourceOrFolder is ResourceInfo)
				{	try
					{	referencingResourcesCount = (ResourceOrFolder as ResourceInfo).GetReferencingResources().Length;
					}
					catch(Exception ex)
					{	FormMapPublish.HandleError(this, ex);
						// The error has already been reported, so Abort tells the caller without
						// showing the form.
						return DialogResult.Abort;
					}
				}
				// With no referencing resources there is nothing to confirm, so the method answers
				// Yes as if the user had agreed.
				if (referencingResourcesCount == 0)
					return DialogResult.Yes;

				//populate the fields
				string operation = "";
				switch (this.operation)
				{	case OperationType.Delete: operation = "Delete"; break;
					case OperationType.Move: operation = "Move"; break;
					case OperationType.Rename: operation = "Rename"; break;
				}
				string resOrFolder = (ResourceOrFolder is ResourceInfo) ? "Resource" : "Folder";
				// Keys are built from parts: deleting a resource with 3 references gives
				// "ResourceDeleteMany", and moving a folder gives "FolderMove" with no One/Many
				// suffix.
				string resourceOperation = resOrFolder + operation;
				string labelResources = resourceOperation;
				if (ResourceOrFolder is ResourceInfo)
				{	if (referencingResourcesCount==1)
						labelResources += "One";
					else
						labelResources += "Many";
				}
				string labelFolderText = LocalizedStrings.GetString("ConfirmationDialog.Description" + labelResources);
				//in case of a resource, we replace the "{0}" with the count
				if (ResourceOrFolder is FolderInfo) //in case of a folder, replace the "{0}" with the folder name
				{
					// Braces are doubled because the text is formatted again below. For example,
					// "a{b}" is inserted as "[a{{b}}]", and the second format turns it back into
					// "[a{b}]".
					string resourceNameBrackets = "[" + resourceName.Replace("{", "{{").Replace("}", "}}") + "]";
					labelFolderText = String.Format(labelFolderText, resourceNameBrackets);
				}
				//caption
				string labelQuestionText = LocalizedStrings.GetString("ConfirmationDialog.Question" + resourceOperation);

				// For a resource, {0} takes the count; a folder's placeholder is already filled,
				// so the count goes unused.
				labelDescription.Text = String.Format(labelFolderText, referencingResourcesCount);
				labelQuestion.Text = String.Format(labelQuestionText);

				//check if label requires a bigger height to accomodate more text
				Size labelDescriptionLength = TextRenderer.MeasureText (labelDescription.Text,labelDescription.Font);
				int labelDescriptionLengthW = labelDescriptionLength.Width;
				int labelDescriptionLengthH = TextRenderer.MeasureText (labelDescription.Text,labelDescription.Font).Height;

				int labelDescriptionWidth = labelDescription.Width;
				int labelDescriptionHeight = labelDescription.Height;

				// Line count is the measured single-line width divided by the label width, rounded
				// up. For example, 650 over 300 gives 3 lines, so the height is (13+3)*3=48 and a
				// 30-high label grows by 18.
				int numberOfLines = labelDescriptionLengthW/labelDescriptionWidth;

				if (labelDescriptionLengthW % labelDescriptionWidth > 0)
					numberOfLines++;

				int desiredHeight = (labelDescriptionLengthH+3)*numberOfLines;
				int increaseHeight = desiredHeight-labelDescriptionHeight;

				if (increaseHeight > 0)
				{
					// The form, the label and the panel all move by the same amount, so the
					// buttons stay below the longer text.
					this.Height += increaseHeight;
					labelDescription.Height += increaseHeight;
					panelBottomHalf.Top += increaseHeight; 
				}

                if (ResourceOrFolder is ResourceInfo)
                {
					this.Text = LocalizedStrings.GetString("ConfirmationDialog.ReferencedResource");
                }
				else if(ResourceOrFolder is FolderInfo)
				{
					this.Text = LocalizedStrings.GetString("ConfirmationDialog.ReferencedFolder");
				}
				// The result comes from the clicked button: Yes, No, Cancel, or OK for Yes to all.
				return base.ShowDialog(owner);
			}
			return DialogResult.Abort;
		}

		private void linkLabelMoreInformation_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
		{
		}

		public enum OperationType {Delete, Rename, Move };
	}
}
