/*
 * Lets the host application plug in palette-set and modal-window behaviour through static delegate
 * fields, which stay null until the host assigns them. The Invoke helpers run a delegate only when
 * it is set, and the ones that return a bool give false for an unset delegate.
 * SimpleUserInteracting uses them to read the auto roll-up state, unroll the palette set while a
 * dialog is open, and restore the state afterwards.
 */
using System.Windows;

namespace Autodesk.Gis.Map.Workflow.Services
{
    public static class MapWorkflowCallback
    {
        public delegate void PaletteSetCallback();
        public delegate bool PaletteSetAutoRollUpCallback();
        public delegate void RestorePaletteSetAutoRollUpCallback(bool rollUp);
        public delegate bool ShowCustomerModalWindowCallback(Window window);

        public static PaletteSetCallback RollUpPaletteSet;
        public static PaletteSetCallback UnRollPaletteSet;
        public static PaletteSetAutoRollUpCallback OriginalPaletteSetAutoRollUp;
        public static RestorePaletteSetAutoRollUpCallback RestorePaletteSetAutoRollUp;
        public static ShowCustomerModalWindowCallback ShowCustomerModalWindow;

        public static void InvokePaletteSetCallback(PaletteSetCallback cal)
        {
            if (cal != null)
                cal();
        }

        public static bool InvokePaletteSetAutoRollUpCallback(PaletteSetAutoRollUpCallback cal)
        {
            if (cal != null)
                return cal();
            return false;
        }

        public static void InvokeRestorePaletteSetAutoRollUpCallback(RestorePaletteSetAutoRollUpCallback cal, bool arg)
        {
            if (cal != null)
                cal(arg);
        }

        public static bool InvokeShowCustomerModalWindowCallback(ShowCustomerModalWindowCallback cal, Window arg)
        {
            if (cal != null)
                return cal(arg);
            return false;
        }
    }
}
