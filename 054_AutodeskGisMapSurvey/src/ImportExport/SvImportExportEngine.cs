using System;
using System.Collections;
using System.Collections.Generic;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Text;
using System.Reflection;
using System.Xml.Serialization;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.Shared;
using Autodesk.Gis.Map.Shared.AsciiImport;


namespace Autodesk.Gis.Map.Survey.ImportExport
{
  public class SvImportExportEngine
  {
    private bool accumulateExceptions;
    private Exception[] exceptions;
    private string plugInLocation = "";
    private Hashtable plugInList = new Hashtable();
    private Hashtable importPlugIns = new Hashtable();
    private Hashtable exportPlugIns = new Hashtable();
    
    public SvImportExportEngine(string plugInLocation)
    {
      this.plugInLocation = plugInLocation;
      Assembly assembly = Assembly.GetExecutingAssembly();
      this.AddPlugInRange(new SvImportExportPlugin[] { new SvImportExportPlugin(assembly, new ISvImportExportHandler[] { 
          new Autodesk.Gis.Map.Survey.ImportExport.LandXml.SvLandXmlPlugIn(),
          new Autodesk.Gis.Map.Survey.ImportExport.ASCII.SvAsciiPlugIn() }) });
      // Handlers of other assemblies in the plug-in folder join the built-in ones.
      this.AddPlugInRange(SvImportExportPlugin.ScanForPlugIns(plugInLocation) ?? new SvImportExportPlugin[0]);
    }

    internal void AddPlugInRange(SvImportExportPlugin[] plugIns)
    {
      foreach (SvImportExportPlugin plugIn in plugIns)
      {
        foreach (ISvImportExportHandler instance in plugIn.Instances)
        {
          if (plugInList[(object)instance] == null)
            plugInList.Add((object)instance, (object)instance);
        }
      }
      RebuildCachedFormats();
    }

    private void RebuildCachedFormats()
    {
      importPlugIns.Clear();
      exportPlugIns.Clear();
      foreach (ISvImportExportHandler key in plugInList.Values)
      {
        if (key.SupportedFormats != null)
        {
          foreach (ISvIoFormat supportedFormat in key.SupportedFormats)
          {
            if (supportedFormat != null && supportedFormat.IoOperationType != SvIoOperationType.None)
            {
              switch (supportedFormat.IoOperationType)
              {
                case SvIoOperationType.Export:
                  if (exportPlugIns[(object)supportedFormat] == null)
                  {
                    exportPlugIns.Add(supportedFormat, key);
                    break;
                  }
                  break;
                case SvIoOperationType.Import:
                  if (importPlugIns[(object)supportedFormat] == null)
                  {
                    importPlugIns.Add(supportedFormat, key);
                    break;
                  }
                  break;
                case SvIoOperationType.ImportExport:
                  if (importPlugIns[(object)supportedFormat] == null)
                    importPlugIns.Add((object)supportedFormat, (object)key);
                  if (exportPlugIns[(object)supportedFormat] == null)
                  {
                    exportPlugIns.Add(supportedFormat, key);
                    break;
                  }
                  break;
              }
            }
          }
        }
      }
    }

    public static string BuildFormatString(ISvIoFormat[] formats, bool addDefault)
    {
      string str = LocalizedStrings.GetString("AllFilesFilter");
      if (formats == null || formats.Length == 0)
        return str;
      Hashtable hashtable = new Hashtable();
      StringBuilder buf = new StringBuilder();
      foreach (ISvIoFormat format in formats)
      {
        if (format.Formats != null && format.Formats.Length != 0)
        {
          foreach (string format1 in format.Formats)
          {
            if (format1 != null && format1.Length != 0 && hashtable[(object)format1] == null)
            {
              hashtable.Add(format1, new object());
              buf.Append(format1);
              buf.Append('|');
            }
          }
        }
      }
      if (hashtable[(object)str] == null && addDefault)
        buf.Append(str);
      else
        buf.Remove(buf.Length - 1, 1);
      return buf.ToString();
    }

    public ISvIoFormat[] ImportFormatsByKey(string key)
    {
      ArrayList list = new ArrayList();
      if (importPlugIns.Count > 0)
      {
        foreach (ISvIoFormat key1 in importPlugIns.Keys)
        {
          if (key1.Key == key)
            list.Add(key1);
        }
      }
      ISvIoFormat[] formats = new ISvIoFormat[list.Count];
      if (formats.Length > 0)
        list.CopyTo((Array)formats, 0);
      Array.Sort((Array)formats, (IComparer)new FormatComparer());
      return formats;
    }

    public ISvIoFormat[] ExportFormatsByKey(string key)
    {
      ArrayList list = new ArrayList();
      if (exportPlugIns.Count > 0)
      {
        foreach (ISvIoFormat key1 in exportPlugIns.Keys)
        {
          if (key1.Key == key)
            list.Add(key1);
        }
      }
      ISvIoFormat[] formats = new ISvIoFormat[list.Count];
      if (formats.Length > 0)
        list.CopyTo((Array)formats, 0);
      Array.Sort((Array)formats, (IComparer)new FormatComparer());
      return formats;
    }

    public ISvIoFormat[] ImportFormats
    {
      get
      {
        ISvIoFormat[] formats = new ISvIoFormat[importPlugIns.Count];
        if (formats.Length > 0)
          importPlugIns.Keys.CopyTo((Array)formats, 0);
        Array.Sort((Array)formats, (IComparer)new FormatComparer());
        return formats;
      }
    }

    public ISvIoFormat[] ExportFormats
    {
      get
      {
        ISvIoFormat[] formats = new ISvIoFormat[exportPlugIns.Count];
        if (formats.Length > 0)
          exportPlugIns.Keys.CopyTo((Array)formats, 0);
        Array.Sort((Array)formats, (IComparer)new FormatComparer());
        return formats;
      }
    }

    public bool AccumulateExceptions
    {
      get
      {
        return accumulateExceptions;
      }
      set
      {
        accumulateExceptions = value;
      }
    }

    public Exception[] Exceptions
    {
      get
      {
        return exceptions;
      }
    }

    public ISvImportExportHandler GetHandlerFromFormat(ISvIoFormat format)
    {
      ISvImportExportHandler handler = null;
      switch (format.IoOperationType)
      {
        case SvIoOperationType.Export:
          handler = exportPlugIns[format] as ISvImportExportHandler;
          break;
        case SvIoOperationType.Import:
          handler = importPlugIns[format] as ISvImportExportHandler;
          break;
        case SvIoOperationType.ImportExport:
          handler = importPlugIns[format] as ISvImportExportHandler;
          if (handler == null)
            handler = exportPlugIns[format] as ISvImportExportHandler;
          break;
      }
      return handler;
    }

    public bool Import(SvObjectWriter handler, string fileName, ISvIoFormat format)
    {
      bool imported = false;
      exceptions = null;
      ISvImportExportHandler iep = this.GetHandlerFromFormat(format);
      if (iep != null)
      {
        try
        {
          iep.AccumulateExceptions = accumulateExceptions;
          imported = iep.Import(handler, fileName, format);
          exceptions = iep.Exceptions;
        }
        finally
        {
          format.CancelHandler = null;
        }
      }
      return imported;
    }

    public IPreviewDataReader ImportPreview(string fileName, ISvIoFormat format)
	{
		IPreviewDataReader previewDataReader = null;
		exceptions = null;
		ISvImportExportHandler formatHandler = this.GetHandlerFromFormat(format);
		if (formatHandler != null)
		{
			if (!format.SupportsPreview)
				throw new Exception(LocalizedStrings.GetString("ExcNoPreviewFormat"));
			formatHandler.AccumulateExceptions = this.accumulateExceptions;
			previewDataReader = formatHandler.ImportPreview(fileName, format);
			this.exceptions = formatHandler.Exceptions;
		}
		return previewDataReader;
	}

	public bool Export(SvObjectReader handler, string fileName, ISvIoFormat format)
	{
		bool exported = false;
		this.exceptions = null;
		ISvImportExportHandler formatHandler = this.GetHandlerFromFormat(format);
		if (formatHandler != null)
		{
			try
			{
				formatHandler.AccumulateExceptions = this.accumulateExceptions;
				exported = formatHandler.Export(handler, fileName, format);
				this.exceptions = formatHandler.Exceptions;
			}
			finally
			{
				ExportDescriptor exportDescriptor = handler.ExportDescriptor;
				if (exportDescriptor != null && exportDescriptor.ProcessedPoints.Count > 0)
				{
					foreach (SurveyPoint surveyPoint in exportDescriptor.ProcessedPoints.Values)
						surveyPoint.UnloadFullObject();
					exportDescriptor.ProcessedPoints.Clear();
				}
				format.CancelHandler = null;
			}
		}
		return exported;
	}

    public bool GetFileMeasures(string fileName, ISvIoFormat format, ref SvUnits units, ref SvCoordinateSystem coordSys)
    {
      return GetHandlerFromFormat(format)?.GetFileMeasures(fileName, format, ref units, ref coordSys) ?? false;
    }
  }
}

namespace Autodesk.Gis.Map.Survey.ImportExport.LandXml
{
  [GeneratedCode("xsd", "2.0.50727.42")]
  [DebuggerStepThrough]
  [DesignerCategory("code")]
  [XmlRoot("LandXML", Namespace = "http://www.landxml.org", IsNullable = true)]
  [Serializable]
  [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org")]
  public class LandXMLInfo
  {

    private ProjectInfo projectField;

    private CoordinateSystemInfo coordinateSystemField;

    private UnitsInfo unitsField;

    private string dateField;

    private string timeField;

    private string versionField;
    
    [XmlElement("Project", typeof(ProjectInfo))]
    public ProjectInfo Project
    {
      get
      {
        return projectField;
      }
      set
      {
        projectField = value;
      }
    }

    [XmlElement("CoordinateSystem", typeof(CoordinateSystemInfo))]
    public CoordinateSystemInfo CoordinateSystem
    {
      get
      {
        return coordinateSystemField;
      }
      set
      {
        coordinateSystemField = value;
      }
    }

    [XmlElement("Units", typeof(UnitsInfo))]
    public UnitsInfo Units
    {
      get
      {
        return unitsField;
      }
      set
      {
        unitsField = value;
      }
    }

    [XmlAttribute]
    public string date
    {
      get
      {
        return dateField;
      }
      set
      {
        dateField = value;
      }
    }

    [XmlAttribute]
    public string time
    {
      get
      {
        return timeField;
      }
      set
      {
        timeField = value;
      }
    }

    [XmlAttribute]
    public string version
    {
      get
      {
        return versionField;
      }
      set
      {
        versionField = value;
      }
    }
  }

  [GeneratedCode("xsd", "2.0.50727.42")]
  [DesignerCategory("code")]
  [DebuggerStepThrough]
  [XmlRoot(Namespace = "http://www.landxml.org", IsNullable = true)]
  [Serializable]
  [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org")]
  public class LandXML
  {

    private string versionField;

    [XmlAttribute]
    public string version
    {
      get
      {
        return versionField;
      }
      set
      {
        versionField = value;
      }
    }
  }
}
