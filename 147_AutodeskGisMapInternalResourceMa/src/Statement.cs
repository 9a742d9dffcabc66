/*
 * Holds one subject, predicate and object triple without any checks; the parameterless constructor
 * leaves all three null, which Model.AddStatement rejects for subject and predicate.
 */
using System;

namespace Autodesk.Gis.Map.Internal.ResourceManager
{
    public class Statement
    {
        public Node Subject { get; set; }
        public Node Predicate { get; set; }
        public Node Object { get; set; }
        public Statement(Node subjectNode, Node predicateNode, Node objectNode)
        {
            Subject = subjectNode;
            Predicate = predicateNode;
            Object = objectNode;
        }
        public Statement()
        {
        }
    }
}
