/*
 * Declares static settings shared by every section: the host services reference, version and
 * parsing flags, the format version written on save, and the extensions that name related files.
 */
using System.CodeDom;
using System.CodeDom.Compiler;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
  public partial class CustomizationSection
  {
    #region members
    /// <summary>
    /// Resolved lazily by the HostServices getter and may be replaced through its setter; IsBldEnv
    /// and IsQuadatorBldEnv consult it only once it is non-null.
    /// </summary>
    [XmlIgnore]
    static IHostServices _hostServices = null;
    private static bool _versionSet = false;
    private static int _currentMajorVersion = -1;
    private static int _currentMinorVersion = -1;

    
    static bool _parsingFile = false;
    static bool _populatingQuickProperties = false;

    /// <summary>
    /// UpdateFileVersion copies these three values into the file version; PostProcess makes a
    /// section read-only when its file's minor version exceeds CUIFileMinorVersion.
    /// </summary>
    [XmlIgnore]
    internal static int CUIFileMajorVersion = 0;
    [XmlIgnore]
    internal static int CUIFileMinorVersion = 6;
    [XmlIgnore]
    internal static int CUIFileIncrementalVersion = 1;

    public static string EXTENSION_TEMPLATE = ".mnu";
    public static string EXTENSION_SOURCE = ".mns";
    public static string EXTENSION_COMPILED = ".mnc";
    public static string EXTENSION_RESOURCE = ".mnr";
    public static string EXTENSION_XML = ".cui";
    public static string EXTENSION_OPC = ".cuix";
    /// <summary>
    /// Save(true) passes this to Path.ChangeExtension, so a.cuix is backed up as a.bak.cuix.
    /// </summary>
    public static string EXTENSION_BACKUP = ".bak.cuix";
    public static string EXTENSION_BAK = ".bak";
    #endregion
  }

}
