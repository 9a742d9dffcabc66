using System;

namespace Autodesk.Gis.Plugins
{
    /// <summary>
    /// What every plug-in of the map add-on tells its host about itself.
    /// </summary>
    public interface IPlugin
    {
        string Title { get; set; }
        string Description { get; set; }
        string Company { get; set; }
        string Version { get; set; }
        Type[] Dependencies { get; set; }
    }
}
