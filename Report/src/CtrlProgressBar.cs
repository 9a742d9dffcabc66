using System.Windows.Forms;

namespace Report
{
	/// <summary>Drives a dialog's progress bar and the group that holds it while a report is made.</summary>
	public class CtrlProgressBar
	{
		private ProgressBar bar;
		private GroupBox group;

		public void Initialize(ProgressBar progressBar, GroupBox groupBox)
		{
			bar = progressBar;
			group = groupBox;
			group.Enabled = false;
		}

		public void ProgressBegin(int steps)
		{
			group.Enabled = true;
			bar.Minimum = 0;
			bar.Maximum = steps;
			bar.Step = 1;
			bar.Value = 0;
		}

		public void PerformStep()
		{
			if (bar.Value < bar.Maximum)
				bar.PerformStep();
			Application.DoEvents();
		}

		public void ProgressEnd()
		{
			bar.Value = 0;
			group.Enabled = false;
		}
	}
}
