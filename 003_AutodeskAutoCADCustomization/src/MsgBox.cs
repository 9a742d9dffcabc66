/*
 * Shows a modal conflict prompt that offers rename, replace, either one for all items, or cancel,
 * and returns the choice as a DialogResults value. Each button's click handler stores its choice
 * in mResult, and the button's DialogResult closes the form. The static Show methods build the
 * title and message, show the form, read DlgResult, and then dispose the form. When
 * HostApplicationServices.Current is null the form uses plain ShowDialog; otherwise the host
 * application shows it, owned by its main window.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	public class MsgBox : System.Windows.Forms.Form
	{
		public enum DialogResults
		{
			Cancel,
			Rename,
			RenameAll,
			Replace,
			ReplaceAll
		}

		private System.Windows.Forms.Button rename;
		private System.Windows.Forms.Button replace;
		private System.Windows.Forms.Button replaceall;
		private System.Windows.Forms.Button renameAll;
		private System.Windows.Forms.Label msg;
		private System.Windows.Forms.Button cancelButton;
		private System.Windows.Forms.PictureBox pictureBox1;
		/// <summary>
		/// Starts as Cancel, the first enum member, so closing the form without a button also
		/// reports Cancel.
		/// </summary>
		private DialogResults mResult;

		public DialogResults DlgResult { get { return mResult; } }

		public MsgBox()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// The icon is converted to a new bitmap here, and Dispose releases it.
			pictureBox1.Image = SystemIcons.Exclamation.ToBitmap();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && pictureBox1 != null && pictureBox1.Image != null )
				pictureBox1.Image.Dispose();
            base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MsgBox));
			this.rename = new System.Windows.Forms.Button();
			this.replace = new System.Windows.Forms.Button();
			this.replaceall = new System.Windows.Forms.Button();
			this.renameAll = new System.Windows.Forms.Button();
			this.msg = new System.Windows.Forms.Label();
			this.cancelButton = new System.Windows.Forms.Button();
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
			this.SuspendLayout();
			// 
			// rename
			// 
			this.rename.DialogResult = System.Windows.Forms.DialogResult.OK;
			resources.ApplyResources(this.rename, "rename");
			this.rename.Name = "rename";
			this.rename.Click += new System.EventHandler(this.rename_Click);
			// 
			// replace
			// 
			this.replace.DialogResult = System.Windows.Forms.DialogResult.OK;
			resources.ApplyResources(this.replace, "replace");
			this.replace.Name = "replace";
			this.replace.Click += new System.EventHandler(this.replace_Click);
			// 
			// replaceall
			// 
			this.replaceall.DialogResult = System.Windows.Forms.DialogResult.OK;
			resources.ApplyResources(this.replaceall, "replaceall");
			this.replaceall.Name = "replaceall";
			this.replaceall.Click += new System.EventHandler(this.replaceall_Click);
			// 
			// renameAll
			// 
			this.renameAll.DialogResult = System.Windows.Forms.DialogResult.OK;
			resources.ApplyResources(this.renameAll, "renameAll");
			this.renameAll.Name = "renameAll";
			this.renameAll.Click += new System.EventHandler(this.renameAll_Click);
			// 
			// msg
			// 
			resources.ApplyResources(this.msg, "msg");
			this.msg.Name = "msg";
			// 
			// cancelButton
			// 
			this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.cancelButton, "cancelButton");
			this.cancelButton.Name = "cancelButton";
			this.cancelButton.Click += new System.EventHandler(this.cancelButton_Click);
			// 
			// pictureBox1
			// 
			resources.ApplyResources(this.pictureBox1, "pictureBox1");
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.TabStop = false;
			// 
			// MsgBox
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.msg);
			this.Controls.Add(this.pictureBox1);
			this.Controls.Add(this.cancelButton);
			this.Controls.Add(this.renameAll);
			this.Controls.Add(this.replaceall);
			this.Controls.Add(this.replace);
			this.Controls.Add(this.rename);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "MsgBox";
			this.ShowInTaskbar = false;
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		public static DialogResults ShowMacroConflictDialog( MenuMacro mac )
		{
			MsgBox dlg = new MsgBox();
			dlg.Text = LocalResources.GetString("DLG_MacroConflictTitle");
			string macroName = mac.macro.Name;
			string msgBody = LocalResources.GetString("DLG_MacroConflictBody");
			// The localized body is a format string, and the macro name fills its {0} placeholder.
			dlg.msg.Text = string.Format( msgBody, macroName );

			if( Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current == null )
			{
				dlg.ShowDialog();
			}
			else
			{
				Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog( Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle, dlg );
			}

			// The result is read before Dispose, because it lives in a field that stays readable
			// after the form closes.
			DialogResults result = dlg.DlgResult;
			dlg.Dispose();
			return result;
		}

		public static DialogResults ShowContainerConflictDialog( string name, string msgBody )
		{
			MsgBox dlg = new MsgBox();
			dlg.Text = LocalResources.GetString("DLG_ContConflictTitle");
			// The caller supplies the format string. A malformed placeholder makes string.Format
			// throw before the form is shown.
			dlg.msg.Text = string.Format( msgBody, name );

			if( Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current == null )
			{
				dlg.ShowDialog();
			}
			else
			{
				Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog( Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle, dlg );
			}

			DialogResults result = dlg.DlgResult;
			dlg.Dispose();
			return result;
		}

		private void rename_Click(object sender, System.EventArgs e)
		{
			mResult = DialogResults.Rename;
		}

		private void replace_Click(object sender, System.EventArgs e)
		{
			mResult = DialogResults.Replace;
		}

		private void replaceall_Click(object sender, System.EventArgs e)
		{
			mResult = DialogResults.ReplaceAll;
		}

		private void renameAll_Click(object sender, System.EventArgs e)
		{
			mResult = DialogResults.RenameAll;
		}

		private void cancelButton_Click(object sender, System.EventArgs e)
		{
			mResult = DialogResults.Cancel;
		}
	}
}
