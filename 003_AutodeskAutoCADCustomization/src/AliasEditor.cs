/*
 * Edits a string array in a property grid through a dialog with one multiline text box, one alias
 * per line, in place of the standard collection list. When the edit value arrives,
 * OnEditValueChanged fills the box with the items uppercased and takes them out of the shared
 * ExistingAliases list, so they are not flagged as duplicates of themselves. On OK, btnOk_Click
 * normalizes each line, blanks any line that ExistingAliases still holds, refuses an all-blank
 * result, and writes the items back only if they differ from the originals. The caller fills
 * ExistingAliases before the editor opens; null turns the duplicate check off.
 */
namespace Autodesk.AutoCAD.Customization
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Collections.Specialized;
	using System.ComponentModel.Design;
	using System.Windows.Forms;

	internal class AliasEditor : CollectionEditor
	{

		/// <summary>
		/// Holds uppercase aliases used elsewhere; matching is case-sensitive, and the form removes
		/// entries from it, so each editing session changes it.
		/// </summary>
		public static StringCollection ExistingAliases = null;

		/// <summary>
		/// Targets string arrays, so the items edited are strings.
		/// </summary>
		public AliasEditor()
			: base(Type.GetType("System.String[]"))
		{
		}

		protected override Object CreateInstance(Type itemType)
		{
			return LocalResources.GetString("PROP_New_Alias");
		}

		protected override Type CreateCollectionItemType()
		{
			return typeof(String);
		}

		protected override CollectionForm CreateCollectionForm()
		{
			return new AliasEditorForm(this);
		}

		protected class AliasEditorForm : CollectionEditor.CollectionForm
		{
			private Button btnOK;
			private Button btnCancel;
			private Label label1;
			private TextBox textEntry;
			/// <summary>
			///	Required designer variable.
			/// </summary>
			private System.ComponentModel.Container components = null;

			public AliasEditorForm(CollectionEditor ed)
				: base(ed)
			{
				// Required designer support
				InitializeComponent();
			}
			/// <summary>
			///		Clean up any resources being used.
			///  </summary>
			protected override void Dispose(bool disposing)
			{
				if (disposing && components != null)
				{
					components.Dispose();
				}
				base.Dispose(disposing);
			}
			#region Windows Form Designer generated code
			/// <summary>
			///		Required method for Designer support - do not modify
			///		the contents of this method with the code editor.
			///  </summary>
			private void InitializeComponent()
			{
				System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(AliasEditor));
				this.btnOK = new Button();
				this.btnCancel = new Button();
				this.label1 = new Label();
				this.textEntry = new TextBox();
				this.SuspendLayout();
				this.btnOK.AccessibleDescription = resources.GetString("btnOK.AccessibleDescription");
				this.btnOK.AccessibleName = resources.GetString("btnOK.AccessibleName");
				this.btnOK.Anchor = (AnchorStyles)(resources.GetObject("btnOK.Anchor"));
				this.btnOK.BackgroundImage = (Image)(resources.GetObject("btnOK.BackgroundImage"));
				this.btnOK.Dock = (DockStyle)(resources.GetObject("btnOK.Dock"));
				this.btnOK.Enabled = ((bool)(resources.GetObject("btnOK.Enabled")));
				this.btnOK.FlatStyle = (FlatStyle)(resources.GetObject("btnOK.FlatStyle"));
				this.btnOK.Font = (Font)(resources.GetObject("btnOK.Font"));
				this.btnOK.Image = (Image)(resources.GetObject("btnOK.Image"));
				this.btnOK.ImageAlign = (ContentAlignment)(resources.GetObject("btnOK.ImageAlign"));
				this.btnOK.ImageIndex = ((int)(resources.GetObject("btnOK.ImageIndex")));
				this.btnOK.ImeMode = (ImeMode)(resources.GetObject("btnOK.ImeMode"));
				this.btnOK.Location = (Point)(resources.GetObject("btnOK.Location"));
				this.btnOK.Name = "btnOK";
				this.btnOK.RightToLeft = (RightToLeft)(resources.GetObject("btnOK.RightToLeft"));
				this.btnOK.Size = (Size)(resources.GetObject("btnOK.Size"));
				this.btnOK.TabIndex = ((int)(resources.GetObject("btnOK.TabIndex")));
				this.btnOK.Text = resources.GetString("btnOK.Text");
				this.btnOK.TextAlign = (ContentAlignment)(resources.GetObject("btnOK.TextAlign"));
				this.btnOK.Visible = ((bool)(resources.GetObject("btnOK.Visible")));
				this.btnOK.Click += new System.EventHandler(this.btnOk_Click);

				this.btnCancel.AccessibleDescription = resources.GetString("btnCancel.AccessibleDescription");
				this.btnCancel.AccessibleName = resources.GetString("btnCancel.AccessibleName");
				this.btnCancel.Anchor = (AnchorStyles)(resources.GetObject("btnCancel.Anchor"));
				this.btnCancel.BackgroundImage = (Image)(resources.GetObject("btnCancel.BackgroundImage"));
				this.btnCancel.DialogResult = DialogResult.Cancel;
				this.btnCancel.Dock = (DockStyle)(resources.GetObject("btnCancel.Dock"));
				this.btnCancel.Enabled = ((bool)(resources.GetObject("btnCancel.Enabled")));
				this.btnCancel.FlatStyle = (FlatStyle)(resources.GetObject("btnCancel.FlatStyle"));
				this.btnCancel.Font = (Font)(resources.GetObject("btnCancel.Font"));
				this.btnCancel.Image = (Image)(resources.GetObject("btnCancel.Image"));
				this.btnCancel.ImageAlign = (ContentAlignment)(resources.GetObject("btnCancel.ImageAlign"));
				this.btnCancel.ImageIndex = ((int)(resources.GetObject("btnCancel.ImageIndex")));
				this.btnCancel.ImeMode = (ImeMode)(resources.GetObject("btnCancel.ImeMode"));
				this.btnCancel.Location = (Point)(resources.GetObject("btnCancel.Location"));
				this.btnCancel.Name = "btnCancel";
				this.btnCancel.RightToLeft = (RightToLeft)(resources.GetObject("btnCancel.RightToLeft"));
				this.btnCancel.Size = (Size)(resources.GetObject("btnCancel.Size"));
				this.btnCancel.TabIndex = ((int)(resources.GetObject("btnCancel.TabIndex")));
				this.btnCancel.Text = resources.GetString("btnCancel.Text");
				this.btnCancel.TextAlign = (ContentAlignment)(resources.GetObject("btnCancel.TextAlign"));
				this.btnCancel.Visible = ((bool)(resources.GetObject("btnCancel.Visible")));

				this.label1.AccessibleDescription = resources.GetString("label1.AccessibleDescription");
				this.label1.AccessibleName = resources.GetString("label1.AccessibleName");
				this.label1.Anchor = (AnchorStyles)(resources.GetObject("label1.Anchor"));
				this.label1.AutoSize = ((bool)(resources.GetObject("label1.AutoSize")));
				this.label1.Dock = (DockStyle)(resources.GetObject("label1.Dock"));
				this.label1.Enabled = ((bool)(resources.GetObject("label1.Enabled")));
				this.label1.Font = (Font)(resources.GetObject("label1.Font"));
				this.label1.Image = (Image)(resources.GetObject("label1.Image"));
				this.label1.ImageAlign = (ContentAlignment)(resources.GetObject("label1.ImageAlign"));
				this.label1.ImageIndex = ((int)(resources.GetObject("label1.ImageIndex")));
				this.label1.ImeMode = (ImeMode)(resources.GetObject("label1.ImeMode"));
				this.label1.Location = (Point)(resources.GetObject("label1.Location"));
				this.label1.Name = "label1";
				this.label1.RightToLeft = (RightToLeft)(resources.GetObject("label1.RightToLeft"));
				this.label1.Size = (Size)(resources.GetObject("label1.Size"));
				this.label1.TabIndex = ((int)(resources.GetObject("label1.TabIndex")));
				this.label1.Text = resources.GetString("label1.Text");
				this.label1.TextAlign = (ContentAlignment)(resources.GetObject("label1.TextAlign"));
				this.label1.Visible = ((bool)(resources.GetObject("label1.Visible")));

				this.textEntry.AccessibleDescription = resources.GetString("textEntry.AccessibleDescription");
				this.textEntry.AccessibleName = resources.GetString("textEntry.AccessibleName");
				this.textEntry.Anchor = (AnchorStyles)(resources.GetObject("textEntry.Anchor"));
				this.textEntry.AutoSize = ((bool)(resources.GetObject("textEntry.AutoSize")));
				this.textEntry.BackgroundImage = (Image)(resources.GetObject("textEntry.BackgroundImage"));
				this.textEntry.Dock = (DockStyle)(resources.GetObject("textEntry.Dock"));
				this.textEntry.Enabled = ((bool)(resources.GetObject("textEntry.Enabled")));
				this.textEntry.Font = (Font)(resources.GetObject("textEntry.Font"));
				this.textEntry.ImeMode = (ImeMode)(resources.GetObject("textEntry.ImeMode"));
				this.textEntry.Location = (Point)(resources.GetObject("textEntry.Location"));
				this.textEntry.MaxLength = ((int)(resources.GetObject("textEntry.MaxLength")));
				this.textEntry.Multiline = ((bool)(resources.GetObject("textEntry.Multiline")));
				this.textEntry.AcceptsReturn = true;
				this.textEntry.Name = "textEntry";
				this.textEntry.PasswordChar = ((char)(resources.GetObject("textEntry.PasswordChar")));
				this.textEntry.RightToLeft = (RightToLeft)(resources.GetObject("textEntry.RightToLeft"));
				this.textEntry.ScrollBars = (ScrollBars)(resources.GetObject("textEntry.ScrollBars"));
				this.textEntry.Size = (Size)(resources.GetObject("textEntry.Size"));
				this.textEntry.TabIndex = ((int)(resources.GetObject("textEntry.TabIndex")));
				this.textEntry.Text = resources.GetString("textEntry.Text");
				this.textEntry.TextAlign = (HorizontalAlignment)(resources.GetObject("textEntry.TextAlign"));
				this.textEntry.Visible = ((bool)(resources.GetObject("textEntry.Visible")));
				this.textEntry.WordWrap = ((bool)(resources.GetObject("textEntry.WordWrap")));
				this.AcceptButton = this.btnOK;
				this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
				this.AccessibleName = resources.GetString("$this.AccessibleName");
				this.AutoScaleBaseSize = (Size)(resources.GetObject("$this.AutoScaleBaseSize"));
				this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
				this.AutoScrollMargin = (Size)(resources.GetObject("$this.AutoScrollMargin"));
				this.AutoScrollMinSize = (Size)(resources.GetObject("$this.AutoScrollMinSize"));
				this.BackgroundImage = (Image)(resources.GetObject("$this.BackgroundImage"));
				this.CancelButton = this.btnCancel;
				this.ClientSize = (Size)(resources.GetObject("$this.ClientSize"));
				this.ControlBox = false;
				this.Controls.Add(this.textEntry);
				this.Controls.Add(this.label1);
				this.Controls.Add(this.btnCancel);
				this.Controls.Add(this.btnOK);
				this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
				this.Font = (Font)(resources.GetObject("$this.Font"));
				this.Icon = (Icon)(resources.GetObject("$this.Icon"));
				this.ImeMode = (ImeMode)(resources.GetObject("$this.ImeMode"));
				this.Location = (Point)(resources.GetObject("$this.Location"));
				this.MaximizeBox = false;
				this.MaximumSize = (Size)(resources.GetObject("$this.MaximumSize"));
				this.MinimumSize = (Size)(resources.GetObject("$this.MinimumSize"));
				this.Name = "AliasEditorForm";
				this.RightToLeft = (RightToLeft)(resources.GetObject("$this.RightToLeft"));
				this.ShowInTaskbar = false;
				this.StartPosition = FormStartPosition.CenterParent;
				this.Text = resources.GetString("$this.Text");
				this.SizeGripStyle = SizeGripStyle.Hide;
				this.StartPosition = FormStartPosition.CenterParent;
				this.ResumeLayout(false);
			}
			#endregion

			/// <summary>
			/// Joins the items with CRLF, so {"ab","cd"} becomes "AB\r\nCD"; items that are not
			/// strings are skipped.
			/// </summary>
			protected override void OnEditValueChanged()
			{
				object[] itemObj = this.Items;
				string itemString = string.Empty;


				int itemCount = itemObj.Length;

				for (int i = 0; i < itemCount; i++)
				{
					if (itemObj[i] is string)
					{
						string upperCaseItem = (itemObj[i] as string).ToUpper();

						if ((AliasEditor.ExistingAliases != null) && AliasEditor.ExistingAliases.Contains(upperCaseItem))
						{
							AliasEditor.ExistingAliases.Remove(upperCaseItem);
						}

						itemString = itemString + upperCaseItem;
						if (i != (itemCount - 1))
						{
							itemString = itemString + "\r\n";
						}
					}
				}
				this.textEntry.Text = itemString;
			}

			private void btnOk_Click(object sender, System.EventArgs e)
			{
				// Clean up textEntry text

				string tempString = this.textEntry.Text;
                
				// Split the text entry
				string[] entryArray = tempString.Split(new char[] { '\n' });
				// Splitting on LF leaves the CR of each CRLF on the line, and the Trim below
				// strips it, so "ab c\r\n x" becomes "AB_C" and "X".
				int entryCount = entryArray.Length;

				int nonEmptyEntryCount = 0;

                
				// remove whitespace and replace space chars with underscores
				for (int i = 0; i < entryCount;i++)
				{
                    // make sure there are no spaces in the array items, replacing with underscores
					entryArray[i]=entryArray[i].Trim(new char[] { '\r',' ' }).Replace(' ', '_').ToUpper();

					// A clash is reported and the line is blanked, so the compaction below drops
					// it.
					if ((AliasEditor.ExistingAliases != null) && AliasEditor.ExistingAliases.Contains(entryArray[i]))
					{
						string warnMessage = LocalResources.GetString("DLG_DuplicateAlias");
						MainForm.ShowAlert(String.Format(warnMessage, entryArray[i]));
						entryArray[i] = "";
					}

					if (entryArray[i].Length > 0)
						nonEmptyEntryCount++;
				}

				// if there were no entries just display the pop-up and get out
				if (nonEmptyEntryCount < 1)
				{
					// btnOK sets no DialogResult, so returning here leaves the dialog open for
					// another try.
					MainForm.ShowAlert(LocalResources.GetString("DLG_NullAlias"));
					this.Activate();
					return;
				}
				
				bool dirty = true;
				object[] itemObj = this.Items;
				int itemCount = itemObj.Length;
				
				// The items count as unchanged only when the counts match and every normalized
				// line equals its original; a blank line or an added trailing newline changes the
				// count, so it counts as a change.
				if( entryCount == itemCount)
				{
					// Need to cover the case where we make edits
					int i;
					for( i=0; i<entryCount; i++ )
					{		
						if( entryArray[i] != (string)itemObj[i] )
							break;
					}
					
					if( i == entryCount )
						dirty = false;
				}

				if ( !dirty )
				{
					this.DialogResult = DialogResult.Cancel;	// nothing changed, don't do anything
				}
				else
				{

					// Copies the non-blank lines, in order, into an array sized by the count from
					// the first loop.
					object[] itemArray = new object[nonEmptyEntryCount];
					int indx=0;

					for (int i = 0; i < entryCount; i++)
					{
						if (0 < entryArray[i].Length)
							itemArray[indx++] = entryArray[i];
					}

					this.Items = itemArray;
					// Setting DialogResult closes the dialog; the mark-dirty call runs only on
					// this changed path.
					this.DialogResult = DialogResult.OK;

					PropertyControl.MarkDirtyAndUpdate();
				}
			}
		}
	}	// end class AliasEditor
}
