using System;
using System.IO;
using System.Windows.Forms;
using Autodesk.AECC.Interop.UiLand;

namespace Report
{
	/// <summary>
	/// The file a report is saved to: its text box holds the path (a report in the Documents
	/// folder at first); the button asks for another through the save dialog.
	/// </summary>
	public class CtrlSaveReportFile
	{
		private const string Filter = "HTML (*.html)|*.html|Excel (*.xls)|*.xls|Text (*.txt)|*.txt";

		private readonly TextBox textBox;

		public CtrlSaveReportFile(TextBox pathTextBox, Button browseButton)
		{
			textBox = pathTextBox;
			textBox.Text = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Report.html");
			browseButton.Click += Browse;
		}

		public string SavePath { get { return textBox.Text; } }

		public ReportFileType ReportFileType { get { return ReportConverter.FileTypeOf(SavePath); } }

		private void Browse(object sender, EventArgs e)
		{
			string path = AeccShowCommonDialogs.ShowFileDlg(textBox.FindForm(), false, Filter, Path.GetDirectoryName(SavePath), "Save Report");
			if (path.Length > 0)
				textBox.Text = path;
		}
	}
}
