// Stand-in for the CAD program's COM automation document (Autodesk.AutoCAD.Interop
// QuadatorDocument): SendCommand types text on the command line. The console host runs one
// command at a time, so the cancel characters (Ctrl+C) have no command of their own to end.
namespace Autodesk.AutoCAD.Interop
{
    public partial class QuadatorDocument
    {
        public void SendCommand(string command) { Send(command); }

        internal static void Send(string text)
        {
            text = text.Replace("\x0003", "");
            if (text.Length > 0)
                CadHost.Host.SendToCommandLine(text);
        }
    }
}
