/*
 * Declares how the embedded files' metadata is written, the counterpart of IEmbeddedSchemaReader.
 */
namespace Autodesk.UUDM.Embedded.Schema {
	public interface IEmbeddedSchemaWriter {
		void WriteEmbeddedSchema(EmbeddedDrawingFiles metadata);
	}
}
