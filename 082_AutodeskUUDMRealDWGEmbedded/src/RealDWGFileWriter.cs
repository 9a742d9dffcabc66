/*
 * Stores payloads inside a DWG drawing in the layout RealDWGFileReader reads back: a
 * UUDMDICTIONARY under the named objects dictionary. Each key holds one Xrecord of binary chunks,
 * or, once a payload passes 8388608 bytes, a sub-dictionary of Xrecords named "0", "1", and so on.
 * The constructor creates an empty drawing if the file is missing, opens it and makes it the
 * working database. Write, Delete and Drop commit their changes in a transaction, and afterwards
 * reclaim memory from the objects that EraseObject erased. Dispose saves the drawing, so changes
 * reach the file only then.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml.Serialization;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.UUDM.Embedded;
using Autodesk.UUDM.Embedded.Schema;
namespace Autodesk.UUDM.RealDWGEmbedded {
	public class RealDWGFileWriter : IEmbeddedFileWriter, IDisposable {
		private const string dictionaryName = "UUDMDICTIONARY";
		private const string schemaName = "UUDMMETADATA";

		private Autodesk.AutoCAD.DatabaseServices.Database database;
		static RealDWGFileWriter() {
			EmbeddedHostService.Initialize();
		}

		public RealDWGFileWriter(String dwgFile) {
			if (ReferenceEquals(null, dwgFile)) throw new ArgumentNullException("dwgFile");
			FileInfo file = new FileInfo(dwgFile);

			if (!file.Exists) {
				database = new Autodesk.AutoCAD.DatabaseServices.Database(true, false);
				// The new file is saved and this temporary database disposed, and the file is then
				// read back like any existing drawing.
				database.SaveAs(dwgFile, Autodesk.AutoCAD.DatabaseServices.DwgVersion.AC1024); //Save as AutoCAD 2010 format
				database.Dispose();
			}

			database = new Autodesk.AutoCAD.DatabaseServices.Database(false, true);
			try {
				// Unlike the reader, every failure is rethrown unchanged once the database is
				// disposed.
				database.ReadDwgFile(dwgFile, FileShare.None, false, null);
			}
			catch {
				database.Dispose();
				database = null;
				throw;
			}
			
			//After this RealDWG will use the specified database as current database.
			Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase = database;
		}

		#region IEmbeddedFileWriter implementation
		public virtual void Write(String key, String filename) {
			// The source file is opened read-only with FileShare.ReadWrite, so it may stay open
			// elsewhere while its bytes are stored.
			using (FileStream filestream = new FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)) {
				Write(key, filestream);
			}
		}

		public virtual void Write(String key, System.IO.Stream stream) {
			if (ReferenceEquals(null, stream)) throw new ArgumentNullException("stream");

			int chunkIndex = 0;
			ObjectIdCollection objectIdCollection = null;

			try {
				using (Transaction transaction = database.TransactionManager.StartTransaction()) {
					using (DBDictionary dictionary = GetUudmDictionary(transaction, true)) {
						// An existing entry under the key is removed and erased first, so a write
						// replaces the old payload instead of merging with it.
						if (dictionary.Contains(key)) {
							ObjectId id = dictionary.GetAt(key);

							dictionary.Remove(key);
							objectIdCollection = EraseObject(transaction, id);
						}

						// Set/Write chunks
						int totalLength = 0;
						List<byte[]> currentByteArray = new List<byte[]>();
						DBDictionary chunkDictionary = null;

						try {
							// Chunks collect until their combined length passes 8388608 bytes;
							// only then is the sub-dictionary created and a record flushed, so
							// smaller payloads end up as one Xrecord directly under the key.
							foreach (byte[] byteArray in ChunkCreator.GetChunks(stream)) {
								totalLength += byteArray.Length;
								currentByteArray.Add(byteArray);

								if (totalLength > 8388608) {
									if (ReferenceEquals(null, chunkDictionary)) {
										chunkDictionary = new Autodesk.AutoCAD.DatabaseServices.DBDictionary();
										dictionary.SetAt(key, chunkDictionary);
										transaction.AddNewlyCreatedDBObject(chunkDictionary, true);
									}

									Autodesk.AutoCAD.DatabaseServices.Xrecord xRecord = new Autodesk.AutoCAD.DatabaseServices.Xrecord();

									try {
										// The new record takes all chunks except the last
										int arrayLength = Math.Max(currentByteArray.Count - 1, 1);
										TypedValue[] array = new TypedValue[arrayLength];

										for (int a = 0; a < arrayLength; a++) {
											array[a] = new TypedValue((int) DxfCode.BinaryChunk, currentByteArray[a]);
										}

										using (ResultBuffer resultBuffer = new ResultBuffer(array)) {
											xRecord.Data = resultBuffer;
										}

										chunkDictionary.SetAt(chunkIndex.ToString(CultureInfo.InvariantCulture), xRecord);
										transaction.AddNewlyCreatedDBObject(xRecord, true);
										chunkIndex++;

										// The remaining chunks are kept for the next record
										byte[][] remainChunks = new byte[currentByteArray.Count - arrayLength][];
										for (int a = arrayLength; a < currentByteArray.Count; a++) {
											remainChunks[a - arrayLength] = currentByteArray[a];
										}

										currentByteArray.Clear();
										// totalLength is rebuilt from the carried chunks so the
										// next threshold check counts them.
										totalLength = 0;

										for (int a = 0; a < remainChunks.Length; a++) {
											currentByteArray.Add(remainChunks[a]);
											totalLength += remainChunks[a].Length;
										}
									}

									finally {
										if (!ReferenceEquals(null, xRecord)) xRecord.Dispose();
									}
								}
							}

							// Add rest chunks
							if (currentByteArray.Count > 0) {
								Autodesk.AutoCAD.DatabaseServices.Xrecord xRecord = new Autodesk.AutoCAD.DatabaseServices.Xrecord();

								try {
									TypedValue[] array = new TypedValue[currentByteArray.Count];

									for (int a = 0; a < currentByteArray.Count; a++) {
										array[a] = new TypedValue((int) DxfCode.BinaryChunk, currentByteArray[a]);
									}

									using (ResultBuffer resultBuffer = new ResultBuffer(array)) {
										xRecord.Data = resultBuffer;
									}

									if (ReferenceEquals(null, chunkDictionary)) {
										dictionary.SetAt(key, xRecord);
									}

									else {
										chunkDictionary.SetAt(chunkIndex.ToString(CultureInfo.InvariantCulture), xRecord);
									}

									transaction.AddNewlyCreatedDBObject(xRecord, true);
								}

								finally {
									if (!ReferenceEquals(null, xRecord)) xRecord.Dispose();
								}
							}
						}

						finally {
							// Only chunkDictionary is disposed here, since it is created in this
							// method; the enclosing using disposes the UUDM dictionary.
							if (!ReferenceEquals(null, chunkDictionary)) chunkDictionary.Dispose();
						}
					}

					transaction.Commit();
				}
			}

			finally {
				// Memory of the erased objects is reclaimed in this finally, after the transaction
				// has been disposed.
				if(!ReferenceEquals(null, objectIdCollection)) {
					try {
						database.ReclaimMemoryFromErasedObjects(objectIdCollection);
					}
					finally {
						objectIdCollection.Dispose();
					}
				}
			}
		}

		public virtual void Delete(String key) {
			ObjectIdCollection objectIdCollection = null;

			try {
				using (Transaction transaction = database.TransactionManager.StartTransaction()) {
					using (DBDictionary dictionary = GetUudmDictionary(transaction, false)) {
						// A missing UUDM dictionary or key is not an error; the transaction then
						// commits without changes.
						if (!ReferenceEquals(null, dictionary) && dictionary.Contains(key)) {
							ObjectId id = dictionary.GetAt(key);

							dictionary.Remove(key);
							objectIdCollection = EraseObject(transaction, id);
						}
					}

					transaction.Commit();
				}
			}

			finally {
				if (!ReferenceEquals(null, objectIdCollection)) {
					try {
						database.ReclaimMemoryFromErasedObjects(objectIdCollection);
					}
					finally {
						objectIdCollection.Dispose();
					}
				}
			}
		}

		public virtual void Drop() {
			ObjectIdCollection objectIdCollection = null;

			try {
				using (Transaction transaction = database.TransactionManager.StartTransaction()) {
					// Removes the whole UUDM dictionary with every stored payload, the schema
					// included.
					using (DBDictionary dictionary = (DBDictionary) transaction.GetObject(database.NamedObjectsDictionaryId, OpenMode.ForWrite, false)) {
						if (dictionary.Contains(dictionaryName)) {
							ObjectId id = dictionary.GetAt(dictionaryName);

							dictionary.Remove(dictionaryName);
							objectIdCollection = EraseObject(transaction, id);

							// The commit runs only when the dictionary existed; otherwise the
							// transaction is disposed uncommitted and nothing changes.
							transaction.Commit();
						}
					}
				}
			}

			finally {
				if (!ReferenceEquals(null, objectIdCollection)) {
					try {
						database.ReclaimMemoryFromErasedObjects(objectIdCollection);
					}
					finally {
						objectIdCollection.Dispose();
					}
				}
			}
		}
		#endregion

		#region IEmbeddedSchemaWriter implementation
		public virtual void WriteEmbeddedSchema(EmbeddedDrawingFiles metadata) {
			using (MemoryStream stream = new MemoryStream()) {
				XmlSerializer serializer = new XmlSerializer(typeof(EmbeddedDrawingFiles));
				serializer.Serialize(stream, metadata);
				// Rewinding lets Write copy the serialized XML from its first byte.
				stream.Seek(0, SeekOrigin.Begin);

				Write(schemaName, stream);
			}
		}
		#endregion

		private DBDictionary GetUudmDictionary(Transaction transaction, bool createIfNotExisting) {
			using (DBDictionary dictionary = (DBDictionary) transaction.GetObject(database.NamedObjectsDictionaryId, OpenMode.ForRead, false)) {
				if (dictionary.Contains(dictionaryName)) {
					ObjectId id = dictionary.GetAt(dictionaryName);
					// An existing UUDM dictionary is opened for write, since callers add or remove
					// its entries.
					DBDictionary result = (DBDictionary) transaction.GetObject(id, OpenMode.ForWrite);

					return result;
				}
				
				if (!createIfNotExisting) {
					return null;
				}
			}

			{
				// Reached only when the dictionary is missing and creation was requested; the
				// named objects dictionary, disposed after the read above, is reopened for write
				// to take the new entry.
				DBDictionary dictionary = (DBDictionary) transaction.GetObject(database.NamedObjectsDictionaryId, OpenMode.ForWrite, false);

				try {
					DBDictionary result = new Autodesk.AutoCAD.DatabaseServices.DBDictionary();
					dictionary.SetAt(dictionaryName, result);
					transaction.AddNewlyCreatedDBObject(result, true);

					return result;
				}

				finally {
					if (!ReferenceEquals(null, dictionary)) dictionary.Dispose();
				}
			}
		}

		/// <summary>
		/// Returns a one-element collection holding the erased id, which callers keep until after
		/// the transaction to reclaim memory.
		/// </summary>
		private ObjectIdCollection EraseObject(Transaction transaction, ObjectId id) {
			ObjectIdCollection result = new ObjectIdCollection();
			result.Add(id);

			using(DBObject dbObject = transaction.GetObject(id, OpenMode.ForWrite)) {
				dbObject.Erase(true);
			}

			database.Purge(result);
			return result;
		}

		public void Dispose() {
			// Saving before disposal writes the committed changes back to the drawing file.
			database.Save();

			if (ReferenceEquals(HostApplicationServices.WorkingDatabase, database)) {
				HostApplicationServices.WorkingDatabase = null;
			}

			database.Dispose();
			database = null;
		}
	}
}
