// Stand-in for the civil add-on's exceptions (Autodesk.Civil).
using System;

namespace Autodesk.Civil
{
    /// <summary>Thrown when a point or station asked for lies off the object.</summary>
    public class PointNotOnEntityException : Exception
    {
        public PointNotOnEntityException(string message) : base(message) { }
    }
}
