/*
 * Represents one part of a triple as text wrapped in the local Uri type, with a flag saying
 * whether it is a literal or a resource. ToString returns that text, and Model stores and compares
 * nodes only through it.
 */
using System;

namespace Autodesk.Gis.Map.Internal.ResourceManager
{
    public class Node
    {
        // The Url for this particular instance
        public Uri Uri { get; set; }
        public NodeType Type { get; internal set; }
        public string Language { get; internal set; }
        public string Literal { get; internal set; }
        /// <summary>
        /// Leaves Type at its default, Resource, and leaves Language and Literal null.
        /// </summary>
        public Node(Uri uri)
        {
            Uri = uri;
        }
        public Node(Uri uri, string language, bool isLiteral)
        {
            Type = NodeType.Resource;
            if (isLiteral)
            {
                Type = NodeType.Literal;
                Literal = uri.ToString();
            }
            Uri = uri;
            Language = language;
        }
        public Node(string strUri, string language, bool isLiteral)
        {
            Type = NodeType.Resource;
            if (isLiteral)
            {
                Type = NodeType.Literal;
                Literal = strUri;
            }
            Uri = new Uri(strUri);
            Language = language;
        }
        public override string ToString()
        {
            return Uri.ToString();
        }
    }
}
