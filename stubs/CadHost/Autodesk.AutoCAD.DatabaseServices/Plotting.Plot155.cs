// Stand-in for the CAD program's plot settings of a layout and the validator that fills them from
// its plot devices (Autodesk.AutoCAD.DatabaseServices.PlotSettings, PlotSettingsValidator), and the
// devices' configurations (Autodesk.AutoCAD.PlottingServices.PlotConfig, PlotConfigManager). The
// devices are a plain table of the stand-in: the None device, a printer and two file devices.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>The device, sheet and sheet size a layout (or model space) is plotted with.</summary>
    [Serializable]
    public partial class PlotSettings : DBObject
    {
        public PlotSettings(bool modelType)
        {
            ModelType = modelType;
            PlotConfigurationName = PlotSettingsValidator.NoneDevice;
            CanonicalMediaName = string.Empty;
        }

        public bool ModelType { get; private set; }

        public string PlotConfigurationName { get; internal set; }

        public string CanonicalMediaName { get; internal set; }

        /// <summary>The sheet's width and height in millimetres.</summary>
        public Point2d PlotPaperSize { get; internal set; }

        public Point2d PaperSize { get { return PlotPaperSize; } }
    }

    public sealed partial class PlotSettingsValidator
    {
        internal const string NoneDevice = "None";

        // Device name, then its sheets: canonical name, local name, width, height (millimetres).
        private static readonly Dictionary<string, object[][]> devices = new Dictionary<string, object[][]>(StringComparer.OrdinalIgnoreCase)
        {
            { NoneDevice, new object[0][] },
            { "Default Windows System Printer.pc3", new[]
                {
                    Sheet("A4", "A4", 210, 297),
                    Sheet("Letter", "Letter", 216, 279),
                } },
            { "DWG To PDF.pc3", new[]
                {
                    Sheet("ISO_full_bleed_A4_(210.00_x_297.00_MM)", "ISO full bleed A4 (210.00 x 297.00 MM)", 210, 297),
                    Sheet("ISO_full_bleed_A3_(297.00_x_420.00_MM)", "ISO full bleed A3 (297.00 x 420.00 MM)", 297, 420),
                    Sheet("ISO_full_bleed_A4_(297.00_x_210.00_MM)", "ISO full bleed A4 (297.00 x 210.00 MM)", 297, 210),
                } },
            { "PublishToWeb PNG.pc3", new[]
                {
                    Sheet("VGA_(640.00_x_480.00_Pixels)", "VGA (640.00 x 480.00 Pixels)", 640, 480),
                    Sheet("Sun_Hi-Res_(1600.00_x_1280.00_Pixels)", "Sun Hi-Res (1600.00 x 1280.00 Pixels)", 1600, 1280),
                } },
        };

        // Whether each device plots to a file, to paper, or both.
        internal static readonly Dictionary<string, PlottingServices.PlotToFileCapability> FileCapabilities = new Dictionary<string, PlottingServices.PlotToFileCapability>(StringComparer.OrdinalIgnoreCase)
        {
            { NoneDevice, PlottingServices.PlotToFileCapability.NoPlotToFile },
            { "Default Windows System Printer.pc3", PlottingServices.PlotToFileCapability.PlotToFileAllowed },
            { "DWG To PDF.pc3", PlottingServices.PlotToFileCapability.MustPlotToFile },
            { "PublishToWeb PNG.pc3", PlottingServices.PlotToFileCapability.MustPlotToFile },
        };

        private static object[] Sheet(string name, string localName, double width, double height)
        {
            return new object[] { name, localName, width, height };
        }

        private PlotSettingsValidator() { }

        public static PlotSettingsValidator Current { get; } = new PlotSettingsValidator();

        public StringCollection GetPlotDeviceList()
        {
            StringCollection names = new StringCollection();
            foreach (string device in devices.Keys)
                names.Add(device);
            return names;
        }

        /// <summary>Sets the device and, when named, the sheet; an unknown device or sheet is InvalidInput.</summary>
        public void SetPlotConfigurationName(PlotSettings plotSet, string plotDeviceName, string mediaName)
        {
            object[][] sheets;
            if (plotDeviceName == null || !devices.TryGetValue(plotDeviceName, out sheets))
                throw new Exception(ErrorStatus.InvalidInput);
            object[] sheet = null;
            if (mediaName != null)
            {
                sheet = Array.Find(sheets, s => (string)s[0] == mediaName);
                if (sheet == null)
                    throw new Exception(ErrorStatus.InvalidInput);
            }
            else if (sheets.Length > 0)
            {
                sheet = sheets[0];
            }
            plotSet.PlotConfigurationName = plotDeviceName;
            plotSet.CanonicalMediaName = sheet == null ? string.Empty : (string)sheet[0];
            plotSet.PlotPaperSize = sheet == null ? new Point2d(0, 0) : new Point2d((double)sheet[2], (double)sheet[3]);
        }

        public StringCollection GetCanonicalMediaNameList(PlotSettings plotSet)
        {
            StringCollection names = new StringCollection();
            foreach (object[] sheet in devices[plotSet.PlotConfigurationName])
                names.Add((string)sheet[0]);
            return names;
        }

        /// <summary>The local name of a sheet of the settings' device; an unknown sheet is InvalidInput.</summary>
        public string GetLocaleMediaName(PlotSettings plotSet, string canonicalName)
        {
            object[] sheet = Array.Find(devices[plotSet.PlotConfigurationName], s => (string)s[0] == canonicalName);
            if (sheet == null)
                throw new Exception(ErrorStatus.InvalidInput);
            return (string)sheet[1];
        }

        /// <summary>The stand-in's device table does not change while it runs: nothing to refresh.</summary>
        public void RefreshLists(PlotSettings plotSet) { }
    }

    /// <summary>A paper space layout: its plot settings and the block holding its entities.</summary>
    [Serializable]
    public sealed partial class Layout : PlotSettings
    {
        public Layout() : base(false) { }
    }
}

namespace Autodesk.AutoCAD.PlottingServices
{
    public enum PlotToFileCapability { NoPlotToFile = 0, PlotToFileAllowed = 1, MustPlotToFile = 2 }

    /// <summary>A plot device's configuration: whether it plots to a file, to paper, or both.</summary>
    public class PlotConfig : IDisposable
    {
        internal PlotConfig(string deviceName, PlotToFileCapability capability)
        {
            DeviceName = deviceName;
            PlotToFileCapability = capability;
        }

        public string DeviceName { get; private set; }

        public PlotToFileCapability PlotToFileCapability { get; private set; }

        public void Dispose() { }
    }

    public static class PlotConfigManager
    {
        /// <summary>Makes the named device current and gives its configuration; an unknown device is InvalidInput.</summary>
        public static PlotConfig SetCurrentConfig(string deviceName)
        {
            PlotToFileCapability capability;
            if (deviceName == null || !DatabaseServices.PlotSettingsValidator.FileCapabilities.TryGetValue(deviceName, out capability))
                throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput);
            CurrentConfig = new PlotConfig(deviceName, capability);
            return CurrentConfig;
        }

        public static PlotConfig CurrentConfig { get; private set; }
    }
}
