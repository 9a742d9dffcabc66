using System;
using Autodesk.UUDM.Embedded.Schema;
namespace Autodesk.UUDM.Embedded {
	/// <summary>
	/// Stores payloads under keys in a file, and the metadata describing them.
	/// </summary>
	public interface IEmbeddedFileWriter : IEmbeddedSchemaWriter {
		void Write(String key, String filename);
		void Write(String key, System.IO.Stream stream);
		void Delete(String key);
		void Drop();
	}
}
