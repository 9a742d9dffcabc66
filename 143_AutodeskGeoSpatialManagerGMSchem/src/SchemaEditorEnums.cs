/*
 * Declares the enumerations the schema editor uses for schema import results, name validation
 * errors, operation modes, property data types, editor modes and table types.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor {
    public enum ImportSchemasErrorCode {
        eOk,
        eNoAllowMultipleSchemas
    }
    public enum NameValidatingError {
		ErrNone,
		ErrSpecialCharacter,
		ErrTooLong,
		ErrEmpty,
    }
    /// <summary>
    /// The values are distinct powers of two, 1 through 8, so each mode has its own bit.
    /// </summary>
    public enum OperatorMode {
        EXECUTE_FOREGROUND = 0x00000001,
        EXECUTE_BACKGROUND = 0x00000002,
        UNDO_FOREGROUND = 0x00000004,
        REDO_FOREGROUND = 0x00000008,
    }
    public enum PropertyPropertiesDataType {
        String = 0,
        Integer = 1
    }
    public enum SchemaEditorMode {
        Edit_Schema_Mode = 0,
	    Edit_SchemaFile_Mode = 1,
	    ReverseEngineering_Mode = 2,
    }
    public enum TableTypeType {
        Default,
        ConcreteTable,
        BaseTable
    }
}
