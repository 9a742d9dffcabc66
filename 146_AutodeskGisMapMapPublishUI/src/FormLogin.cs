using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.MapPublish.UI
{
	/// <summary>
	/// Summary description for FormLogin.
	/// </summary>
	public class FormLogin : System.Windows.Forms.Form
	{
		private System.Windows.Forms.TextBox textBox1;
		private System.Windows.Forms.TextBox textBox2;
		private System.Windows.Forms.Label labelUserName;
		private System.Windows.Forms.Label labelPassword;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.CheckBox checkBoxRemember;
		private System.Windows.Forms.Label labelSite;
		FormMapPublish mainForm;
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// The labels are widened to fit their localized text, and the items beside them shift
		/// right by the same amount so nothing overlaps. Heights are not adjusted.
		/// </summary>
		public FormLogin(FormMapPublish parentForm)
		{
			InitializeComponent();

			mainForm = parentForm;
			labelSite.Text = mainForm.SiteName;

			//calculate the width we got to work with for the labels
			int labelWidth = labelUserName.Width;

			int usernameLabelW = TextRenderer.MeasureText (labelUserName.Text,labelUserName.Font).Width;
			int passwordLabelW = TextRenderer.MeasureText (labelPassword.Text,labelPassword.Font).Width;
			Size okbtnSize = TextRenderer.MeasureText (buttonOK.Text,buttonOK.Font);
			Size cancelbtnSize = TextRenderer.MeasureText (buttonCancel.Text,buttonCancel.Font);

			int grandTotalxtraWidth=0;
			int maxLabelWidth = Math.Max(usernameLabelW,passwordLabelW);
			
			if (maxLabelWidth > labelWidth)	//if theb labels dont fit in width, push items 
			{	//there is a better calculation possible here. now the three items <labelsite, checkbox, buttons are moved a
				//left to accommodate the biggest item, but the textboxes are only moved by the difference
				int extraWidth = maxLabelWidth-labelWidth;

				extraWidth += 1;	//a little extra.
				grandTotalxtraWidth=extraWidth;

				//extra width for site label
				labelSite.Width = labelSite.Width + extraWidth*2;	//label is centered. so have to push "2" extra width

				//extra width for user label
				labelUserName.Width = labelUserName.Width + extraWidth;

				//extra width for password label
				labelPassword.Width = labelPassword.Width + extraWidth;

				//checkbox width
				checkBoxRemember.Left = checkBoxRemember.Left + extraWidth;

				//extra width for ok/cancel buttons
				buttonOK.Left = buttonOK.Left + extraWidth;
				// Only when the labels overflow are the buttons widened, if needed, to fit their
				// text; the designer size is never reduced.
				int okGrow = Math.Max(0, buttonOK.GetPreferredSize(Size.Empty).Width - buttonOK.Width);
				buttonOK.Width = buttonOK.Width + okGrow;
				buttonCancel.Width = Math.Max(buttonCancel.Width, buttonCancel.GetPreferredSize(Size.Empty).Width);
				buttonCancel.Left = buttonCancel.Left + extraWidth + okGrow;

				//extra width for username and password textbox
				textBox1.Width = textBox1.Width + extraWidth;
				textBox1.Left = textBox1.Left + extraWidth;

				textBox2.Width = textBox2.Width + extraWidth;
				textBox2.Left = textBox2.Left + extraWidth;

				//increase form width by the total amount of right width moved (so it snugly fits around controls).
				this.Width = this.Width + grandTotalxtraWidth*2;
				
				//top/bottom move is not worked out, because currently we assume that the difference will not be much.
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose (bool disposing)
		{
			if (disposing)
			{
				if (components != null)
					components.Dispose();
			}
			base.Dispose (disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormLogin));
			this.textBox1 = new System.Windows.Forms.TextBox();
			this.textBox2 = new System.Windows.Forms.TextBox();
			this.labelUserName = new System.Windows.Forms.Label();
			this.labelPassword = new System.Windows.Forms.Label();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.checkBoxRemember = new System.Windows.Forms.CheckBox();
			this.labelSite = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// textBox1
			// 
			resources.ApplyResources(this.textBox1, "textBox1");
			this.textBox1.Name = "textBox1";
			// 
			// textBox2
			// 
			resources.ApplyResources(this.textBox2, "textBox2");
			this.textBox2.Name = "textBox2";
			// 
			// labelUserName
			// 
			resources.ApplyResources(this.labelUserName, "labelUserName");
			this.labelUserName.Name = "labelUserName";
			// 
			// labelPassword
			// 
			resources.ApplyResources(this.labelPassword, "labelPassword");
			this.labelPassword.Name = "labelPassword";
			// 
			// buttonOK
			// 
			this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			resources.ApplyResources(this.buttonOK, "buttonOK");
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.Click += new System.EventHandler(this.button1_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.buttonCancel, "buttonCancel");
			this.buttonCancel.Name = "buttonCancel";
			// 
			// checkBoxRemember
			// 
			resources.ApplyResources(this.checkBoxRemember, "checkBoxRemember");
			this.checkBoxRemember.Name = "checkBoxRemember";
			// 
			// labelSite
			// 
			this.labelSite.BackColor = System.Drawing.SystemColors.ControlDark;
			resources.ApplyResources(this.labelSite, "labelSite");
			this.labelSite.Name = "labelSite";
			// 
			// FormLogin
			// 
			this.AcceptButton = this.buttonOK;
			resources.ApplyResources(this, "$this");
			this.CancelButton = this.buttonCancel;
			this.Controls.Add(this.labelSite);
			this.Controls.Add(this.checkBoxRemember);
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonOK);
			this.Controls.Add(this.labelPassword);
			this.Controls.Add(this.labelUserName);
			this.Controls.Add(this.textBox2);
			this.Controls.Add(this.textBox1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormLogin";
			this.ShowInTaskbar = false;
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		private void button1_Click(object sender, System.EventArgs e){}

		public string UserName
		{
			get {return textBox1.Text;
			}
			set {textBox1.Text = value;
			}
		}
	
		public string Password
		{
			get {return textBox2.Text;
			}
			set {textBox2.Text = value;
			}
		}

		public bool RememberPassword
		{
			get{return checkBoxRemember.Checked;}
			set{checkBoxRemember.Checked=value;}
	}
	}
	}
