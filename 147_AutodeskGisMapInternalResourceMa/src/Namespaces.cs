/*
 * Shared XML namespaces and fixed strings: Constants holds the Model table column names and the
 * RDF element, attribute and parse-type names that Parser and Serializer read and write.
 */
using System;
using System.Xml.Linq;

namespace Autodesk.Gis.Map.Internal.ResourceManager
{
    public class Namespaces
    {
        public static XNamespace RdfNS = "http://www.w3.org/1999/02/22-rdf-syntax-ns#";
        public static XNamespace JalranixNS = "http://www.mapvendor.example/gis/resource/definitions/";
    }

    public class Constants
    {
        public static string Subject = "Subject";
        public static string Predicate = "Predicate";
        public static string Object = "Object";
        /// <summary>
        /// A column name only; the XML attribute name is ParseType below.
        /// </summary>
        public static string ParseTypeColumn = "Parse Type";
        public static string Description = "Description";
        public static string About = "about";
        public static string Resource = "resource";
        public static string Name = "name";
        public static string Type = "type";
        /// <summary>
        /// Serves both as the Model's parse-type marker and as the rdf:parseType value checked by
        /// Parser.
        /// </summary>
        public static string Literal = "Literal";
        public static string ParseType = "parseType";
    }
}
