using System;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// Specifies the reason that a map place holder config is invalid
    /// </summary>
    [Flags]
    public enum InvalidMapPlaceHolderConfigType
    {
        /// <summary>
        /// Zero means no flag is set. It is not a bit, so testing it with &amp; always matches.
        /// </summary>
        Unknown = 0,

        /// <summary>
        /// Missing or invalid map geometry defined in config table
        /// </summary>
        Geometry = 1,

        /// <summary>
        /// Missing or inexisting dm map
        /// </summary>
        DisplayModelMap = 32,

        /// <summary>
        /// Any form of scale is not available in the plot item configuration table
        /// </summary>
        Scale = 2,

        /// <summary>
        /// Bits 1, 2, 4, 8, 16 and 32 are independent, so any combination can be reported together.
        /// </summary>
        InsertionPoint = 16,

        /// <summary>
        /// A scale is present, but to small
        /// </summary>
        ScaleTooSmall = 8,

        /// <summary>
        /// A scale is present, but to big
        /// </summary>
        ScaleTooLarge = 4

    }
}
