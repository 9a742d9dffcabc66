/*
 * Pairs a display name with the ParserConfig that tells the parser how to split and type each
 * line. ToString returns the name, so a list or combo box holding these objects shows that name.
 */
using System;

using Autodesk.Gis.Map.Shared.AsciiImport;

namespace Autodesk.Gis.Map.AsciiImport.UI
{
    internal class ImportAsciiFormat
    {
        private ParserConfig parserConfig;
        private String name;
        
        public ImportAsciiFormat(String name, ParserConfig parserConfig)
        {
            this.name = name;
            this.parserConfig = parserConfig;
        }

        //Public accessors
        public ParserConfig ParserConfig
        {
            get { return parserConfig;}
            set { parserConfig = value;}
        }
        
        public String Name
        {
            get { return name; }
            set { name = value; }
        }

        public override String ToString()
        {
            return name;
        }
    }
}
