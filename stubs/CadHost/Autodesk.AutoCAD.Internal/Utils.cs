// Stand-in for the CAD program's internal services (Autodesk.AutoCAD.Internal): the utilities the
// customization editor calls, its task dialogs' names, debug checks and the customization bridge.
using System;
using System.Collections.Specialized;
using System.Diagnostics;
using System.IO;
using Autodesk.AutoCAD.ApplicationServices;

namespace Autodesk.AutoCAD.Internal
{
    public static partial class Utils
    {
        /// <summary>Switches to the drawing screen; the console host has only the command line.</summary>
        public static void GraphScr() { }

        /// <summary>Records the open menus and toolbars before the editor changes them.</summary>
        public static void CUISaveMenuAndToolbarState() { }

        /// <summary>Loads the menus again from the main customization file (MENUNAME).</summary>
        public static void ReloadMenus(string menuFile, bool a, bool b)
        {
            CadHost.Host.Show("Menus reloaded from " + (menuFile ?? Application.GetSystemVariable("MENUNAME")));
        }

        /// <summary>Makes a workspace current (system variable WSCURRENT).</summary>
        public static void SetCurrentWorkspace(string name, bool a, bool b)
        {
            Application.SetSystemVariable("WSCURRENT", name);
        }

        public static void SetQnewTemplateAfterInitialSetup() { }

        /// <summary>Starts dragging commands onto a toolbar; the console host has no toolbars to drop on.</summary>
        public static void StartToolbarDragDrop(StringCollection groups, StringCollection names, StringCollection ids, StringCollection macros,
            StringCollection helps, StringCollection smallImages, StringCollection largeImages, StringCollection locals) { }

        /// <summary>Hands a button image to the program's image cache.</summary>
        public static void TransferBitmap(string resourceId) { }

        /// <summary>The folder of the program's button images.</summary>
        public static string IconFilePath()
        {
            return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Icons");
        }

        public static bool IsPointOverToolbar(int x, int y) { return false; }

        public static bool IsOEM() { return false; }

        /// <summary>The console host evaluates no DIESEL; the expression stays as written.</summary>
        public static string GetDieselEvalString(string expression) { return expression; }

        /// <summary>Whether a product feature flag is on: the host sets none, so each keeps its default.</summary>
        public static bool IsFlagOn(uint flag, bool defaultValue) { return defaultValue; }

        public static bool CUIIsUsingSmallIcon() { return true; }
    }

    public static class DebugUtil
    {
        [Conditional("DEBUG")]
        public static void Assert(bool condition) { Debug.Assert(condition); }

        public static bool Verify(bool condition) { return condition; }

        [Conditional("DEBUG")]
        public static void LogVerboseMessage(string message) { Debug.WriteLine(message); }
    }

    /// <summary>The customization interface the editor hands the program (its COM bridge).</summary>
    public static class CustomizationUtilities
    {
        public static object CustomizationInterface { get; private set; }

        public static void SetCustomizationInterface(object customization) { CustomizationInterface = customization; }
    }
}
