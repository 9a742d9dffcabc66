namespace Autodesk.AutoCAD.Customization {   
    /// <summary>
    /// Implemented by tree items to say whether cut, copy and drag may start from them.
    /// </summary>
    internal interface DragSourceItem {
        bool IsDragSource { get; set; }
    }   // Interface for deciding on which tree node cut copy drag drop is enabled 
}
