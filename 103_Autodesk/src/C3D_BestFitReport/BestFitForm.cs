namespace C3D_BestFitReport
{
    using System;
    using System.Windows.Forms;

    /// <summary>
    /// Report dialog of the best-fit commands. It lists the len values that the native routine
    /// writes after its header in results (element 6 holds len, element 7 the success flag).
    /// </summary>
    public class BestFitForm : Form
    {
        /// <summary>
        /// 1 for the alignment report, 2 for the profile report.
        /// </summary>
        public int type;
        public int len;
        public double[] results;

        private ListBox listResults = new ListBox();

        public BestFitForm()
        {
            listResults.Dock = DockStyle.Fill;
            Controls.Add(listResults);
        }

        protected override void OnLoad(EventArgs e)
        {
            Text = (type == 1) ? "Best Fit Alignment" : "Best Fit Profile";
            for (int i = 8; i < 8 + len; i++)
                listResults.Items.Add(ReportUtilities.RoundStr(results[i], 3));
            base.OnLoad(e);
        }
    }
}
