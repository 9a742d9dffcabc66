/*
 * Declares one schema element state, Used, as the single bit 0x0010.
 */
namespace OSGeo.FDO.Schema {
    public enum SchemaElementStateEx {
        SchemaElementState_Used = 0x0010
    }
}
