namespace Autodesk.UUDM.Embedded.Schema {
	public interface IEmbeddedSchemaReader {
		/// <summary>
		/// Returns null when the file holds no metadata.
		/// </summary>
		EmbeddedDrawingFiles ReadEmbeddedSchema();
	}
}
