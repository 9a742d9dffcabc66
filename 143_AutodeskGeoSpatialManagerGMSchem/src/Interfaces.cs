using System;
using System.ComponentModel;
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    #region Enumeration
    public enum DescValidatingError : int
    {
        ErrNone = 0,
        ErrTooLong = 1,

    }
#if OPERATORMODE_SECOND_COPY // built from SchemaEditorEnums.cs (README)
    /// <summary>
    /// the operator mode of visitor pattern.
    /// EXECUTE means accept and execute visitor
    /// COMMIT means accept and commit visitor
    /// CANCEL means accept and cancel visitor
    /// </summary>
    public enum OperatorMode : int
    {
        /// <summary>
        /// The values are distinct powers of two, so they can be combined as flags.
        /// </summary>
        EXECUTE = 1,
        COMMIT = 2,
        CANCEL = 4
    };
#endif
    /// <summary>
    /// the mode of actor pattern.
    /// EXECUTE means accept and validate actor
    /// COMMIT means accept and do actor
    /// CANCEL means accept and cancel actor
    /// </summary>
    public enum ActionMode : int
    {
        /// <summary>
        /// The values match OperatorMode one to one.
        /// </summary>
        EXECUTE = 1,
        COMMIT = 2,
        CANCEL = 4
    }
    /// <summary>
    /// Feature Class Type
    /// </summary>
    public enum FeatureClassType : int
    {
        FeatureClass = 0,
        NonFeatureClass = 1
    }
    /// <summary>
    /// Content Type of blob/clob property
    /// </summary>
    public enum ContentTypeType : int
    {
        Default = 0,
        Built_In = 1,
        AGF = 2,
        AGF_Text = 3,
        WKB = 4,
        WKT = 5
    }
    /// <summary>
    /// Column Type of blob/clob property
    /// </summary>
    public enum ColumnTypeType : int
    {
        Default = 0,
        Built_In = 1,
        BLOB = 2,
        CLOB = 3,
        String = 4
    }
    #endregion
    #region Interfaces
#if IVISITOR_SECOND_COPY // built from IVisitor.cs (README)
    /// <summary>
    /// Here, the difinition refers to Gof's book.
    /// It is not same as c/c++ visitor pattern.
    /// The visitor pattern is a flexible design pattern,
    /// It provide a convenient way to operator a object with
    /// figure strcuture in a centralization place.
    /// </summary>
    public interface IVisitor
    {
        /// <summary>
        /// visit datastore
        /// </summary>
        /// <param name="store"></param>
        /// <param name="mode"></param>
        /// <returns></returns>
        bool VisitDataStore(DataStore store, OperatorMode mode, params object[] args);
        /// <summary>
        /// visit feature class
        /// </summary>
        /// <param name="feature"></param>
        /// <param name="mode"></param>
        /// <returns></returns>
        bool VisitFeatureClass(FeatureClass feature, OperatorMode mode, params object[] args);
        /// <summary>
        /// visit shp/sdf etc provider
        /// </summary>
        /// <param name="provider"></param>
        /// <param name="mode"></param>
        /// <returns></returns>
        bool VisitFileBasedProvider(FileBasedProvider provider, OperatorMode mode, params object[] args);
        /// <summary>
        /// visit properties
        /// </summary>
        /// <param name="property"></param>
        /// <param name="mode"></param>
        /// <returns></returns>
        bool VisitProperty(Property property, OperatorMode mode, params object[] args);
        /// <summary>
        /// visit rdbms provider, sql/+++
        /// </summary>
        /// <param name="provider"></param>
        /// <param name="mode"></param>
        /// <returns></returns>
        bool VisitRDBMSProvider(RDBMSProvider provider, OperatorMode mode, params object[] args);
        /// <summary>
        /// visit schema
        /// </summary>
        /// <param name="schema"></param>
        /// <param name="mode"></param>
        /// <returns></returns>
        bool VisitSchema(Schema schema, OperatorMode mode, params object[] args);
        /// <summary>
        /// visit schema file
        /// </summary>
        /// <param name="file"></param>
        /// <param name="mode"></param>
        /// <returns></returns>
        bool VisitSchemaFile(SchemaFile file, OperatorMode mode, params object[] args);
        /// <summary>
        /// visit service
        /// </summary>
        /// <param name="service"></param>
        /// <param name="mode"></param>
        /// <returns></returns>
        bool VisitService(Service service, OperatorMode mode, params object[] args);
        /// <summary>
        /// visit schema file home
        /// </summary>
        /// <param name="home"></param>
        /// <param name="mode"></param>
        /// <returns></returns>
        bool VisitSchemaFileHome(SchemaFileHome home, OperatorMode mode, params object[] args);
    }
#endif
    /// <summary>
    /// each tree node must has a corresponding visitor that visit item of the node and
    /// tree nodes again.
    /// </summary>
    public interface IActionVisitor
    {
        /// <summary>
        /// visit datastore node action
        /// </summary>
        /// <param name="store"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        bool VisitDataStore(DataStoreNode store, ActionMode mode, params object[] args);
        /// <summary>
        /// visit feature class node action
        /// </summary>
        /// <param name="feature"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        bool VisitFeatureClass(FeatureClassNode feature, ActionMode mode, params object[] args);
        /// <summary>
        /// visit fileprovider node action
        /// </summary>
        /// <param name="provider"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        bool VisitFileBasedProvider(FileBasedProviderNode provider, ActionMode mode, params object[] args);
        /// <summary>
        /// visit property action
        /// </summary>
        /// <param name="property"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        bool VisitProperty(PropertyNode property, ActionMode mode, params object[] args);
        /// <summary>
        /// visit rdbms provider node action
        /// </summary>
        /// <param name="provider"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        bool VisitRDBMSProvider(RDBMSProviderNode provider, ActionMode mode, params object[] args);
        /// <summary>
        /// visit schema node action
        /// </summary>
        /// <param name="schema"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        bool VisitSchema(SchemaNode schema, ActionMode mode, params object[] args);
        /// <summary>
        /// visit schemafile node action
        /// </summary>
        /// <param name="file"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        bool VisitSchemaFile(SchemaFileNode file, ActionMode mode, params object[] args);
        /// <summary>
        /// visit service node action
        /// </summary>
        /// <param name="service"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        bool VisitService(ServiceNode service, ActionMode mode, params object[] args);
        /// <summary>
        /// visit schemafilehome node action
        /// </summary>
        /// <param name="home"></param>
        /// <param name="mode"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        bool VisitSchemaFileHome(SchemaFileHomeNode home, ActionMode mode, params object[] args);
    };
    /// <summary>
    /// When it refers to MemberInfo, it sets to Property
    /// </summary>
    public interface IListTypeForObjectProperty : ICloneable
    {
        ObjectType GetListType();
        [TypeConverter(typeof(OrderTypeTypeConverter))]
        OrderType Order
        {
            get;
            set;
        }
        DataPropertyDefinition IdentityProperty
        {            
            get;
            set;
        }
        string TypeText
        {
            get;
        }
    }
    /// <summary>
    /// Command Pattern
    /// The command class is an absrtact class defining interface of execute
    /// and unexecute. In concrete command class, It implments methods.
    /// For example, open a connection, new schema, delete a schema ...
    /// Another component, command stack, is a container of command object.
    /// Program use the component to undo and redo which all the command executed.
    /// The structure of concrete command can implements a new command easilly.
    /// </summary>
    public interface Command
    {
        /// <summary>
        /// clone command Object
        /// </summary>
        /// <returns></returns>
        Command Clone();
        /// <summary>
        /// execute
        /// </summary>
        /// <param name="is_foreground">the extension because the operation is foreground, no gui</param>
        /// <returns></returns>
        bool Execute(bool is_foreground, params object[] args);
        /// <summary>
        /// get undoable
        /// 
        /// </summary>
        bool Undoable
        {
            get;
        }
        /// <summary>
        /// undo undoable command
        /// </summary>
        /// <returns></returns>
        bool Undo();
        /// <summary>
        /// redo undoed command
        /// </summary>
        /// <returns></returns>
        bool Redo();
        /// <summary>
        /// get source Item
        /// </summary>
        Item Source
        {
            get;
        }
        /// <summary>
        /// get target Item
        /// </summary>
        Item Target
        {
            get;
        }
    }
    #endregion
}
