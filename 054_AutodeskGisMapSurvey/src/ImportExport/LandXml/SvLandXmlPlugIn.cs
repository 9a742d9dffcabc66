/*
 * Publishes the LandXML formats and runs import, export and measure reading for them.
 * SupportedFormats builds four format entries on first use: one import entry and exports for
 * versions 1.0, 1.1 and 1.2. Import and Export check the format's direction and processor, attach
 * the caller's handler and cancel handler to that format's processor for one RunProcess call, then
 * detach them. Errors go through HandleException, which either throws or collects them in a list
 * that each Import or Export call clears first. GetFileMeasures reads units and coordinate system
 * from the file header.
 */
using System;
using System.Text;
using System.Collections;
using System.IO;

using Autodesk.Gis.Map.Shared.AsciiImport;
using Autodesk.Gis.Map.Shared;
using Autodesk.Gis.Map.Survey.ImportExport.Utils;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.ImportExport.LandXml
{
   class SvLandXmlPlugIn : ISvImportExportHandler 
   {
       #region Public methods

        public SvLandXmlPlugIn()
        {
            // Constructor.
        }

      #endregion

      #region Private members

      /// <summary>
      /// When false (the default), HandleException throws. When true, errors are collected in
      /// exceptions instead, and the same flag is copied to the processor before it runs.
      /// </summary>
      private bool bAccumulateExceptions;

      private ISvIoFormat[] m_formats;

      /// <summary>
      /// This list is shared with the processor through RunProcess, so errors found during
      /// processing land here too. It is cleared at the start of every Import and Export, so it
      /// only describes the last call.
      /// </summary>
      private ArrayList exceptions = new ArrayList();

      /// <summary>
      /// Generates all formats what this plugin can supports.
      /// </summary>
      private void GenerateFormats()
      {
         // Four entries are added in order. The first is an Import entry named "LandXML" with a
         // LandXmlImportProcessor. Then come Export entries named "1.0", "1.1" and "1.2", each
         // with a LandXmlExportProcessor built for LandXml100, LandXml110 or LandXml120. All four
         // have Key "LandXML" and share one formats array holding a single localized entry. The
         // list is then copied into m_formats in that same order.
         ArrayList list = new ArrayList();
         // The same variable is reassigned for each entry. Every entry is added to the list before
         // the variable moves on to the next one.
         SvIoFormatLandXml format = null;
         //
         // local string content in the list of SvIoFormat
         //
         String[] formats = new string[] 
         { 
            LocalizedStrings.GetString("LandXmlImportExportFormat"), // 0 
         };
         //
         // create import format
         //
         format = new SvIoFormatLandXml("LandXML", 
                                        SvIoOperationType.Import);
         // key
         format.Key = "LandXML";
         // info
         format.Info = LocalizedStrings.GetString("LandXmlImportFormatName");
         // formats
         format.Formats = formats;
         // title
         format.Title = LocalizedStrings.GetString("LandXmlImportTitle");
         // description
         format.Description = LocalizedStrings.GetString("LandXmlImportInfo");
         // processor
         format.ImportProcessor = new LandXmlImportProcessor();
         // add it to the format
         list.Add(format);
         //
         // create export format
         //
         format = new SvIoFormatLandXml("1.0"
                                        , SvIoOperationType.Export);
         // key
         format.Key = "LandXML";
         // info
         format.Info = LocalizedStrings.GetString("LandXmlV10ExportFormatName");
         // formats
         format.Formats = formats;
         // title
         format.Title = LocalizedStrings.GetString("LandXmlExportTitle");
         // description
         format.Description = LocalizedStrings.GetString("ExportLandXMLV10Info");
         // processor
         format.ExportProcessor = new LandXmlExportProcessor(LandXmlFormatType.LandXml100);
         // add it to the format
         list.Add(format);
         //
         // create export format
         //
         format = new SvIoFormatLandXml("1.1"
                                        , SvIoOperationType.Export);
         // key
         format.Key = "LandXML";
         // formats
         format.Formats = formats;
         // info
         format.Info = LocalizedStrings.GetString("LandXmlV11ExportFormatName");
         // title
         format.Title = LocalizedStrings.GetString("LandXmlExportTitle");
         // description
         format.Description = LocalizedStrings.GetString("ExportLandXMLV11Info");
         // processor
         format.ExportProcessor = new LandXmlExportProcessor(LandXmlFormatType.LandXml110);
         // add it to the format
         list.Add(format);
         //
         // create export format
         //
         format = new SvIoFormatLandXml("1.2"
                                        , SvIoOperationType.Export);
         // key
         format.Key = "LandXML";
         // formats
         format.Formats = formats;
         // info
         format.Info = LocalizedStrings.GetString("LandXmlV12ExportFormatName");
         // title
         format.Title = LocalizedStrings.GetString("LandXmlExportTitle");
         // description
         format.Description = LocalizedStrings.GetString("ExportLandXMLV12Info");
         // processor
         format.ExportProcessor = new LandXmlExportProcessor(LandXmlFormatType.LandXml120);
         // add it to the format
         list.Add(format);
         //
         // local variable
         //
         int i = 0;
         // get the supported formats
         m_formats = new ISvIoFormat[list.Count];
         //
         // iteration
         //
         foreach (ISvIoFormat ioformat in list)
            m_formats[i++] = ioformat;
      }
      #endregion

      #region Implementation of ISvObjectWriter

        /// <summary>
        /// Read at the start of each Import and Export, then passed on to the processor. Changing
        /// it during a run does not affect that run's processor.
        /// </summary>
        public bool AccumulateExceptions
        {
            get
            {
                return bAccumulateExceptions;
            }
            set
            {
                bAccumulateExceptions = value;
            }
        }
        /// <summary>
        /// Returns a fresh array copy of the collected errors. Later calls that clear the list do
        /// not change an array already returned.
        /// </summary>
        public Exception[] Exceptions
        {
             get
             {
                 return exceptions.ToArray(typeof(Exception)) as Exception[];
             }
        }

      /// <summary>
      /// Rethrowing the same exception object keeps the call's failure visible to callers that do
      /// not accumulate. When accumulating, the caller still returns false right after this call,
      /// so the operation stops either way.
      /// </summary>
      public void HandleException(Exception exc)
      { 
          if (bAccumulateExceptions)
          {
              exceptions.Add(exc);
              return;
          }
          
          throw exc;
      }
      public bool Import(SvObjectWriter handler
                         , string fileName
                         , ISvIoFormat format)
      {
          // The waypoint is reached before any validation, so it is recorded even when the import
          // is rejected.
          SvLandXmlWaypoint wp = new SvLandXmlWaypoint();
          wp.WpReached();

          SvIoFormatLandXml lxForm = format as SvIoFormatLandXml;
          exceptions.Clear();
         // A format passes only if it is the LandXML format type and its operation type is neither
         // Export nor None.
         if (lxForm == null || 
             format.IoOperationType == SvIoOperationType.Export ||
             format.IoOperationType == SvIoOperationType.None)
         {
             HandleException(new Exception(
                LocalizedStrings.GetString("LandXmlImportInvalidFrm")));
            return false;
         }
          ILandXmlIeProcessor process = lxForm.ImportProcessor;

         // A missing processor and a missing writer both get the same localized error.
         if (process == null || handler == null)
         {
                HandleException(new Exception(
                    LocalizedStrings.GetString("LandXmlImportInvalidHnd")));
                return false;
         }
         LandXmlFormatType readFormat = LandXmlFormatType.None;
          // LoadLandXML reports the detected LandXML version through readFormat. A file whose
          // version cannot be detected, or that yields no data, makes the call return false
          // without calling HandleException, so nothing is added to Exceptions and nothing is
          // thrown.
          object xmlData = SvLandXmlIo.LoadLandXML(fileName, ref readFormat);
          if (readFormat == LandXmlFormatType.None || xmlData == null) return false;
         // The processor object is stored on the format entry and reused for later imports. The
         // finally block detaches the handlers even if RunProcess throws, so the processor keeps
         // no reference to this caller's writer or cancel handler. The exception itself still
         // propagates to the caller.
         try
         {
             process.CancelHandler = format.CancelHandler;
             process.WriteHandler = handler;
             // The version comes from the file itself, not from the format entry, so one import
             // entry serves every LandXML version.
             process.Version = readFormat;
             process.AccumulateExceptions = bAccumulateExceptions;
             process.RunProcess(fileName, xmlData, exceptions);
         }
         finally
         {
             process.CancelHandler = null;
             process.WriteHandler = null;
         }
          // True means the process ran. Errors collected while accumulating do not change this, so
          // callers must also check Exceptions.
          return true;
      }

      /// <summary>
      /// No preview is offered for LandXML; callers always get null.
      /// </summary>
      public IPreviewDataReader ImportPreview(string fileName, ISvIoFormat format)
      {
          return null;
      }
      #endregion

      #region Implementation of ISvObjectReader
      /// <summary>
      /// This mirrors Import with the directions swapped. A format passes only if it is the LandXML
      /// type and its operation type is neither Import nor None. Both rejection paths report the
      /// same localized message.
      /// </summary>
      public bool Export(SvObjectReader handler, string fileName, ISvIoFormat format)
      {
          SvIoFormatLandXml lxForm = format as SvIoFormatLandXml;
          exceptions.Clear();
          if (lxForm == null || 
              format.IoOperationType == SvIoOperationType.Import ||
              format.IoOperationType == SvIoOperationType.None)
          {
            HandleException(new Exception(
                LocalizedStrings.GetString("ExclExportInvalidType")));
              return false;
          }
          ILandXmlIeProcessor process = lxForm.ExportProcessor;

          if (process == null || handler == null)
          {
            HandleException(new Exception(
                LocalizedStrings.GetString("ExclExportInvalidType")));
              return false;
          }
          try
          {
              process.CancelHandler = format.CancelHandler;
              process.ReadHandler = handler;
              // No Version is set here, because each export processor received its LandXML version
              // when GenerateFormats built it.
              process.AccumulateExceptions = bAccumulateExceptions;
              // Export passes null as the XML data, because the processor writes the file named by
              // fileName rather than reading one.
              process.RunProcess(fileName, null, exceptions);
          }
          finally
          {
              process.CancelHandler = null;
              process.ReadHandler = null;
          }
          return true;
      }
      #endregion

      #region Overriden ISvImportExportHandler functions

      /// <summary>
      /// Returns true once header info is read, even if it has neither a coordinate system nor base
      /// units. In that case both out values stay null.
      /// </summary>
      public bool GetFileMeasures(string fileName
                                  , ISvIoFormat format
                                  , ref SvUnits units
                                  , ref SvCoordinateSystem coordSys)
      {
          SvIoFormatLandXml lxForm = format as SvIoFormatLandXml;
          // Clearing both outputs first means every false return leaves them null, except when an
          // exception occurs after one of them has been assigned.
          units = null;
          coordSys = null;
          if (lxForm == null || File.Exists(fileName) == false)
          {
              return false;
          }
          try
          {
              LandXMLInfo xmlInfo = SvLandXmlIo.GetLandXMLInfo(fileName);
              if (xmlInfo != null)
              {
                  CoordinateSystemInfo sysInfo = xmlInfo.CoordinateSystem;
                  if (sysInfo != null)
                  {
                      coordSys = new SvCoordinateSystem(sysInfo.name);
                      coordSys.Description = sysInfo.desc;
                      coordSys.EpsgCode = sysInfo.epsgCode;
                      coordSys.WktCode = sysInfo.ogcWktCode;
                      coordSys.GeographicCoordinateSystemName = sysInfo.geographicCoordinateSystemName;
                      coordSys.ProjectedCoordinateSystemName = sysInfo.projectedCoordinateSystemName;
                      coordSys.HorizontalCoordSysName = sysInfo.horizontalCoordinateSystemName;
                      // When the coordinate system has no name of its own, the horizontal system
                      // name is used instead.
                      if (String.IsNullOrEmpty(sysInfo.name))
                      {
                          coordSys.Name = sysInfo.horizontalCoordinateSystemName;
                      }
                  }
                  UnitsInfo unitInfo = xmlInfo.Units;
                  if (unitInfo != null && unitInfo.Item != null)
                  {
                      // Only a BaseUnitsInfo item is read. Any other kind of unit item leaves
                      // units null.
                      BaseUnitsInfo baseUnitInfo = unitInfo.Item as BaseUnitsInfo;
                      if (baseUnitInfo != null)
                      {
                          units = new SvUnits();

                          // Each of the three unit kinds is converted separately. A null
                          // conversion result leaves that property at SvUnits' own default, so a
                          // file can set the linear unit but not the angular one.
                          object value = UnivTypeConverter.ConvertToType(
                              typeof(SvAngularType), baseUnitInfo.angularUnit);
                          if (value != null)
                              units.AngularType = (SvAngularType)value;
                          value = UnivTypeConverter.ConvertToType(
                              typeof(LinearType), baseUnitInfo.linearUnit);
                          if (value != null)
                              units.LinearType = (LinearType)value;
                          value = UnivTypeConverter.ConvertToType(
                              typeof(SvElevationType), baseUnitInfo.elevationUnit);
                          if (value != null)
                              units.ElevationType = (SvElevationType)value;                        
                      }
                  }
                  return true;
              }
          }
          catch (Exception) { }
          // Reached when the format is not LandXML, the file is missing, no info was read, or
          // reading threw.
          return false;
      }

      #endregion

      #region Overriden properties of ISvImportExportHandler

      /// <summary>
      /// The entries are built only on the first read and then reused. Callers therefore share the
      /// same format objects and processors across calls.
      /// </summary>
      public ISvIoFormat[] SupportedFormats
      {
         get
         {
            if (m_formats == null)
               GenerateFormats();
            return m_formats;
         }
      }
      #endregion
   }
}
