namespace Autodesk.UUDM.Embedded.Schema {
	/// <summary>
	/// Metadata of the files embedded in a drawing, stored as XML by XmlSerializer. No code in
	/// this tree reads or sets any of its fields, so it carries none.
	/// </summary>
	public class EmbeddedDrawingFiles {
	}
}
