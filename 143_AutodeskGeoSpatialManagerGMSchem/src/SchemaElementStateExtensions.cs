namespace OSGeo.FDO.Schema
{
    /// <summary>The "used" bit helpers as called on an element state (st.resetUsed()).</summary>
    public static class SchemaElementStateExtensions
    {
        public static SchemaElementState resetUsed(this SchemaElementState st)
        {
            return SchemaElementStateExHelper.resetUsed(st);
        }
    }
}
