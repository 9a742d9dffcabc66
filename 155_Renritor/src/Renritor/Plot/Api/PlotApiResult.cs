using System;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// This delegates are the central interface for users that want to support AutoCAD Block
    /// Handling. The delegate function is registered with a plugin (either singular or overriding
    /// the reigstration mechanism). If this function does return false, and AutoCAD blocks are actually 
    /// included, the plotting process falls back to ignore the head/foot contents and issues an error 
    /// message. Furthermore depending on the reigstration method using static instance or non shared
    /// working space, the implemenation of BlockInserted and  BlocksInserted should maKe use of this
    /// function, not acces the last inserted block. Find further documentation on each function.
    /// </summary>
    /// <remarks>
    /// The delegate mechanism was used here on purpose, so that each Plottype plugin can choose its 
    /// own preferred way of implementing the Block Handling.
    /// </remarks>
    /// <param name="blockDatabase">The database that represents a inserted block</param>
    /// <returns>
    /// Flag if the block handler assumed handling of blocks. 
    /// </returns>
    public delegate bool BlockInsertingHandler(Autodesk.AutoCAD.DatabaseServices.Database blockDatabase);

    /// <summary>
    /// This enum defines error codes that can be returned by PlotApi methods.
    /// </summary>
    public enum PlotApiResult { Success = 0, NoMap3dDatabase, NoActiveMap = 2, UnknownError = 3 }

    /// <summary>
    /// The location of the icon
    /// </summary>
    public enum IconAttachment
    {
        /// <summary>
        /// The values follow numeric keypad positions: 7-8-9 for the top row, 4-5-6 for the middle
        /// row and 1-2-3 for the bottom row.
        /// </summary>
        TopLeft = 7,
        TopCenter = 8,
        TopRight = 9,
        MiddleLeft = 4,
        MiddleCenter = 5,
        MiddleRight = 6,
        BottomLeft = 1,
        BottomCenter = 2,
        BottomRight = 3
    }

    /// <summary>
    /// Instructs Plot API modification of DesignVersion settings
    /// </summary>
    [Flags]
    public enum ModificationOptions
    {
        /// <summary>
        /// Single-bit flags. All is 2|4|1 = 7, and None (0) asks for no modification.
        /// </summary>
        None = 0,
        TranslateInsertion = 2,
        Rotate = 4,
        Resize = 1,
        All = TranslateInsertion | Rotate | Resize
    }
}
