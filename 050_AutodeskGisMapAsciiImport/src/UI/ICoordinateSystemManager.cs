namespace Autodesk.Gis.Map.AsciiImport.UI
{
    /// <summary>
    /// Types of available methods to choose coordinate systems.
    /// </summary>
    internal enum CoordinateSystemType
    { 
        /// <summary>
        /// No action.
        /// </summary>
        None,
        /// <summary>
        /// LastUsed to choose a Coordinate system.
        /// </summary>
        LastUsed,
        /// <summary>
        /// Drawing to choose a Coordinate system.
        /// </summary>
        DWG,
        /// <summary>
        /// DataStore to choose a Coordinate system.
        /// </summary>
        DataStore
    };


    /// <summary>
    /// Lets the dialog hand a chosen coordinate system to its owner without depending on its type.
    /// </summary>
    public interface ICoordinateSystemManager
    {
        /// <summary>
        /// Receives the coordinate system text exactly as chosen, with no checks made here.
        /// </summary>
        void SetCoordinateSystem(string coordSys);
    }
}
