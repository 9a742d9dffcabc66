// Stand-in for the map add-on's display management module (AcMapDisplayManagement.arx), managed side:
// the count of a display element's layer's features checked out for editing (the layer's edit set).
using System;
using System.Runtime.InteropServices;
using CadHost.Native;
using OSGeo.MapGuide;

namespace MapHost.DisplayManagement
{
    public static class NativeBridge
    {
        [DllImport("AcMapDisplayManagement", EntryPoint = "Host_Register")]
        private static extern void RegisterEntry(string name, IntPtr function);

        /// <summary>Hands the library its implementations; the library calls it on its first use.</summary>
        public static void Register()
        {
            NativeEntries.Register(RegisterEntry, typeof(NativeBridge));
        }

        /// <summary>The features of the current map's layer shown by the display element (its handle)
        /// that are in the layer's edit set.</summary>
        [NativeEntry("LayerEditableFeaturesCount")]
        private static long LayerEditableFeaturesCount(IntPtr elementText)
        {
            string element = Marshal.PtrToStringAnsi(elementText);
            foreach (MgLayerBase layer in MapHost.NativeBridge.CurrentMap.Layers)
            {
                LayerState state = MapHost.NativeBridge.StateOf(MapHost.NativeBridge.Layer(MgDisposable.getCPtr(layer)));
                if (!state.Element.IsNull && state.Element.Handle.ToString() == element)
                    return state.EditSet.Count;
            }
            return 0;
        }

        /// <summary>Shows or hides features of a display element's layer: the engine stand-in draws no
        /// features (a layer's one entity stands for them all), so there is nothing to show or hide.</summary>
        [NativeEntry("SetFeatureVisibility")]
        private static void SetFeatureVisibility(IntPtr elementText, IntPtr ids, int count, bool visible)
        {
        }
    }
}
