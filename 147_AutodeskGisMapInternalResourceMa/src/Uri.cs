/*
 * Stores a path string without parsing or checking it, and ToString returns it unchanged.
 */
using System;

namespace Autodesk.Gis.Map.Internal.ResourceManager
{
    public class Uri
    {
        string path;
        public Uri(string path)
        {
            this.path = path;
        }
        public override string ToString()
        {
            return this.path;
        }
    }
}
