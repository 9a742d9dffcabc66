/*
 * Carries a statement sequence between Model and Serializer; Model.ToStream fills it with a lazy
 * query.
 */
using System.Collections.Generic;

namespace Autodesk.Gis.Map.Internal.ResourceManager
{
    public class Stream
    {
        public IEnumerable<Statement> Statements { get; set; }

        public Stream()
        {
        
        }
    }
}
