/*
 * Registers AutoCAD commands that call a native best-fit routine for alignments or profiles,
 * passing in a large double buffer that the native side writes into. When the buffer's status slot
 * reads 1, the whole buffer goes to a BestFitForm dialog, with type 1 for alignment and 2 for
 * profile. Two further command names just forward to the same methods.
 */
namespace C3D_BestFitReport
{
    using System.Runtime.InteropServices;

    using Autodesk.Belretec;

    using Autodesk.AutoCAD.Runtime;

    public class Commands
    {
        /// <summary>
        /// Both entry points come from the same native module. The array is marshaled as a pointer
        /// to its first element, and the results are read back from that same array after the call.
        /// </summary>
        [DllImport("C3D_BestFit9.arx", CharSet = CharSet.Auto)]
        public static extern int bestfitalignment_dotNET(double[] ptr);

        [DllImport("C3D_BestFit9.arx", CharSet = CharSet.Auto)]
        public static extern int bestfitprofile_dotNET(double[] ptr);

        [CommandMethod("C3D_BESTFITALIGNMENT")]
        public static void BF()
        {
            double[] retVal = new double[524288];


            int rc = bestfitalignment_dotNET(retVal);
            // Slot 6 holds a length, truncated to int and passed on as len. Slot 7 is a flag: only
            // exactly 1 opens the report, and any other value ends the command with no output.
            int len = (int)retVal[6];
            if ((int)retVal[7] == 1)
            {
                BestFitForm report = new BestFitForm();
                report.type = 1;
                report.len = len;
                report.results = retVal;

                report.ShowDialog();
            }
        }

        /// <summary>
        /// Alias command name that runs the same code as C3D_BESTFITALIGNMENT.
        /// </summary>
        [CommandMethod("CreateBestfitAlignment")]
        public static void BF1()
        {
            Commands.BF();
        }

        [CommandMethod("C3D_BESTFITPROFILE")]
        public static void BFP()
        {
            double[] retVal = new double[524288];
            
            int rc = bestfitprofile_dotNET(retVal);
            int len = (int)retVal[6];
            if ((int)retVal[7] == 1)
            {
                BestFitForm report = new BestFitForm();
                report.type = 2;
                report.len = len;
                report.results = retVal;

                report.ShowDialog();
            }
        }

        [CommandMethod("CreateBestfitProfile")]
        public static void BFP1()
        {
            Commands.BFP();
        }
    }
}
