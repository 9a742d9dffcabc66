/*
 * A LandXML import or export format entry that carries the processor used for its direction and
 * can summarise a file's header for display. The plugin gives import entries an ImportProcessor
 * and export entries an ExportProcessor, then reads the matching property back when Import or
 * Export runs.
 */
using System;
using System.IO;

using Autodesk.Gis.Map.Shared.AsciiImport;
using Autodesk.Gis.Map.Shared;
using Autodesk.Gis.Map.Survey.ImportExport.Utils;

namespace Autodesk.Gis.Map.Survey.ImportExport.LandXml
{
   class SvIoFormatLandXml : SvIoFormat
   {
      #region Constructor
      public SvIoFormatLandXml(String name, SvIoOperationType type) : base(name, type)
      {
      }
      #endregion

      public ILandXmlIeProcessor ImportProcessor
      {
          get
          {
              return m_importProcessor;
          }
          set
          {
              m_importProcessor = value;
          }
      }
      public ILandXmlIeProcessor ExportProcessor
      {
          get
          {
              return m_exportProcessor;
          }
          set
          {
              m_exportProcessor = value;
          }
      }
      /// <summary>
      /// Returns null when the file is absent, when reading its LandXML info throws (the exception
      /// is swallowed), or when no info comes back. Otherwise it wraps the info in a
      /// LandXmlInfoDisplay.
      /// </summary>
      public override object GetInfoFile(string fileName)
      {
          LandXMLInfo xmlInfo = null;
          if (File.Exists(fileName) == false)
          {
              return null;
          }
          try
          {
              xmlInfo = SvLandXmlIo.GetLandXMLInfo(fileName);
          }
          catch (Exception) { }
          if (xmlInfo == null) return null;
          return new LandXmlInfoDisplay(xmlInfo);
      }

      /// <summary>
      /// Units and coordinate system are the two measures that GetFileMeasures in the plugin can
      /// fill from a file.
      /// </summary>
      public override SvMeasureType SupportedMeasures
      {
          get
          {
              return SvMeasureType.Units | SvMeasureType.CoordinateSystem;
          }
      }

      private ILandXmlIeProcessor m_importProcessor;
      private ILandXmlIeProcessor m_exportProcessor;
   }
}
