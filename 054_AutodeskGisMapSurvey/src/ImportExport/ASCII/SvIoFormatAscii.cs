/*
 * Extends the base format with a ParserConfig, which the ASCII plug-in sets after construction and
 * reads for import and preview. GetInfoFile returns null for a path that does not exist, and
 * otherwise a display object holding a fixed string.
 */
using System;
using Autodesk.Gis.Map.Shared.AsciiImport;
using System.IO;

namespace Autodesk.Gis.Map.Survey.ImportExport.ASCII
{
    class SvIoFormatAscii : SvIoFormat
    {
        public SvIoFormatAscii(string name, SvIoOperationType type) : base(name, type)
        {
        }
        public ParserConfig ParserConfig
        {
            get { return parserConfig; }
            set { parserConfig = value; }
        }
        public override object GetInfoFile(string fileName)
        {
            AsciiInfoDisplay infoFile = null;
            if (!File.Exists(fileName))
            {
                return null;
            }
            try
            {
                infoFile = new AsciiInfoDisplay("ASCII file format");
            }
            catch (System.Exception)
            {
            }

            return infoFile;
        }
        private ParserConfig parserConfig;
    }
}
