using System.Drawing;

namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// The public interface for host services
  /// </summary>
  public interface IHostServices
  {
     /// <summary>
     /// Evaluates the DIESEL string and returns a string of the result.
     /// </summary>
     /// <param name="dieselExpression"></param>
     /// <returns></returns>
     string GetDieselEvalString(string dieselExpression);
     
     /// <summary>
     /// Get the product registry root key
     /// </summary>
     /// <returns>The base key.</returns>
     string RegistryProductRootKey();

     /// <summary>
     /// Display an alert box.
     /// </summary>
     /// <param name="message"></param>
     /// <param name="title"></param>
     void DisplayMessage(string message, string title);

     /// <summary>
     /// Write to the command window
     /// </summary>
     /// <param name="message"></param>
     void WriteMessage(string message);

     /// <summary>
     /// Return the current run mode
     /// </summary>
     /// <returns></returns>
     int QueryMode();

     /// <summary>
     /// Not documented here; the result comes from the host.
     /// </summary>
     bool IsOEM();

     /// <summary>
     /// Finds the fully qualified file and directory name of the specified file.
     /// </summary>
     /// <param name="fileName">The name of the file to find.</param>
     /// <returns>The fully qualified name of the file.</returns>
     string FindFile(string fileName);

     /// <summary>
     /// Returns the host's enterprise customization file as a section object.
     /// </summary>
     CustomizationSection EnterpriseCUIFile();
     
     /// <summary>
     /// Inserts a pulldown onto the menu bar
     /// </summary>
     /// <param name="menuGroupName"></param>
     /// <param name="alias"></param>
     void InsertMenuOnMenuBar(string menuGroupName, string alias);
     
     /// <summary>
     /// Get a list of menu groups that are currently loaded
     /// </summary>
     System.Collections.ArrayList GetLoadedMenuGroupNames();

     /// <summary>
     /// Generates a property collection based on the ObjectType specified.
     /// </summary>
     /// <param name="ot"></param>
     void GeneratePropertyCollection(ObjectType ot);


     /// <summary>
     /// Will return the bitmap from the image cache that has the string id.
     /// </summary>
     /// <param name="imageId"></param>
     /// <returns></returns>
     Bitmap GetCachedImage(string imageId, bool return_null);
  }

  /// <summary>
  /// Implemented by objects whose image can change and that must tell listeners through
  /// ImageUpdated.
  /// </summary>
  public interface IImageContainer
  {
     event ImageUpdatedEventHandler ImageUpdated;
  }
  
  public interface IValidator
  {
     /// <summary>
     /// Determines whether or not a given NameValue pair is valid according
     /// to the Validator.
     /// </summary>
     /// <returns></returns>
     bool isValid(System.EventArgs e);
  }

  public interface ICustomizationContainer
  {
    CustomizationCollection ContainerCollection { get; }
  }

  public interface IReference
  {
    /// <summary>
    /// MacroID and MenuMacroReference are meant to identify the same macro.
    /// </summary>
    string MacroID { get; set; }
    MenuMacro MenuMacroReference { get; } 
  }

  public interface IPropertyBag
  {
    /// <summary>
    /// All overloads add one entry to the property sheet; later ones add a type editor, converter,
    /// validator or read-only flag.
    /// </summary>
    void AddProperty(object obj, 
          string memberName, 
          string name, 
          System.Type type,
          string category, 
          string description,
          object defaultValue);

    void AddProperty(object obj, 
          string memberName, 
          string name, 
          System.Type type,
          string category, 
          string description,
          object defaultValue,
          bool readOnly);

    void AddProperty(object obj, 
          string memberName, 
          string name, 
          System.Type type,
          string category, 
          string description,
          object defaultValue,
          string typeEditor, 
          PropertyConverters converter);

    void AddProperty(object obj, 
          string memberName, 
          string name, 
          System.Type type,
          string category, 
          string description,
          object defaultValue,
          string typeEditor, 
          PropertyConverters converter,
          bool readOnly);

    /// <summary>
    /// The validator is passed by name as a string, not as an IValidator.
    /// </summary>
    void AddProperty(object obj, 
          string memberName, 
          string name, 
          System.Type type,
          string category, 
          string description,
          object defaultValue,
          string typeEditor, 
          PropertyConverters converter, 
          string validator);
  }

  /// <summary>
  /// Internal, so only code in this assembly can see the lazy-loading query.
  /// </summary>
  internal interface IInternalHostServices
  {
    bool LazyLoading();
  }

  public interface IShortcutKeyCombo
  {
     /// <summary>
     /// Together with ShortcutKey this gives the name and key that ShortcutKeyChangeAction tells
     /// apart.
     /// </summary>
     string ShortcutName();

     string ShortcutKey();
  }
}
