using System;
using System.Collections.Generic;
using Autodesk.UUDM.Embedded.Schema;
namespace Autodesk.UUDM.Embedded {
	/// <summary>
	/// Reads payloads stored under keys in a file, and the metadata describing them.
	/// </summary>
	public interface IEmbeddedFileReader : IEmbeddedSchemaReader {
		ReadStatus Read(String key, String filename);
		ReadStatus Read(String key, System.IO.Stream stream);
		ICollection<String> ReadAllKeys();
	}
}
