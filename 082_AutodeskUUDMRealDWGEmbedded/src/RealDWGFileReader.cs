/*
 * Reads payloads stored inside a DWG drawing, each under a key in a UUDMDICTIONARY entry of the
 * drawing's named objects dictionary. The static constructor starts the RealDWG host before any
 * database is created. The constructor opens the drawing and makes it the working database until
 * Dispose. Read copies a payload's binary chunks into a stream, ReadAllKeys lists the stored keys,
 * and ReadEmbeddedSchema deserializes the XML stored under UUDMMETADATA. The transactions here are
 * never committed.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml.Serialization;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.UUDM.Embedded;
using Autodesk.UUDM.Embedded.Schema;
namespace Autodesk.UUDM.RealDWGEmbedded {
	public class RealDWGFileReader : IEmbeddedFileReader, IDisposable {
		private const string dictionaryName = "UUDMDICTIONARY";
		private const string schemaName = "UUDMMETADATA";
		private Autodesk.AutoCAD.DatabaseServices.Database database;

		static RealDWGFileReader() {
			EmbeddedHostService.Initialize();
		}

		public RealDWGFileReader(String dwgFile) {
			if (ReferenceEquals(null, dwgFile)) throw new ArgumentNullException("dwgFile");

			// The database is created empty so that ReadDwgFile fills it; on a runtime failure it
			// is disposed before the exception leaves.
			database = new Autodesk.AutoCAD.DatabaseServices.Database(false, true);
		
			try {
				database.ReadDwgFile(dwgFile, FileShare.None, false, null);
			}

			catch (Autodesk.AutoCAD.Runtime.Exception exception) {
				database.Dispose();
				database = null;

				if (exception.ErrorStatus == ErrorStatus.FileSharingViolation || (int) exception.ErrorStatus == 0x1b1) { //File is open in another program.
					// A locked drawing surfaces as UnauthorizedAccessException; other runtime
					// errors are rethrown unchanged.
					throw new UnauthorizedAccessException(exception.Message, exception);
				}

				throw;
			}
			
			//After this method RealDWG will use the specified database as current database.
			Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase = database;
		}

		#region IEmbeddedFileReader implementation
		public virtual ReadStatus Read(String key, String filename) {
			// FileMode.Create creates or truncates the target before reading, so an existing file
			// is emptied even when the key turns out to be missing.
			using(FileStream filestream = new FileStream(filename, FileMode.Create, FileAccess.Write, FileShare.None)) {
				return Read(key, filestream);
			}
		}

		public virtual ReadStatus Read(String key, System.IO.Stream stream){
			if (ReferenceEquals(null, stream)) throw new ArgumentNullException("stream");

			using (Transaction transaction = database.TransactionManager.StartTransaction()) {
				using (DBDictionary dictionary = GetUudmDictionary(transaction)) {
					// A drawing without the UUDM dictionary reports FileNotExisting, one without
					// the key reports ObjectNotExisting; in both cases nothing is written to the
					// stream.
					if (ReferenceEquals(null, dictionary)) return ReadStatus.FileNotExisting;
					if (!dictionary.Contains(key)) return ReadStatus.ObjectNotExisting;

					ObjectId id = dictionary.GetAt(key);
					DBObject dbObject = transaction.GetObject(id, OpenMode.ForRead);

					try {
						// A payload of up to 8388608 bytes is stored as one Xrecord whose binary
						// values are written out in order.
						if (dbObject is Autodesk.AutoCAD.DatabaseServices.Xrecord) {
							Autodesk.AutoCAD.DatabaseServices.Xrecord xRecord = (Autodesk.AutoCAD.DatabaseServices.Xrecord) dbObject;
					
							using (ResultBuffer resultBuffer = xRecord.Data) {
								foreach(TypedValue typedValue in resultBuffer) {
									byte[] byteArray = (byte[]) typedValue.Value;
									stream.Write(byteArray, 0, byteArray.Length);
								}
							}
						}
						else if(dbObject is Autodesk.AutoCAD.DatabaseServices.DBDictionary) {
							Autodesk.AutoCAD.DatabaseServices.DBDictionary xRecords = (Autodesk.AutoCAD.DatabaseServices.DBDictionary) dbObject;
							int recordIndex = 0;

							// A larger payload is a dictionary of Xrecords named "0", "1", and so
							// on, in the writer's layout; reading stops at the first missing
							// index, so the output ends at any gap.
							while(xRecords.Contains(recordIndex.ToString(CultureInfo.InvariantCulture))) {
								ObjectId xRecordId = xRecords.GetAt(recordIndex.ToString(CultureInfo.InvariantCulture));

								using(Autodesk.AutoCAD.DatabaseServices.Xrecord currentXRecord = (Autodesk.AutoCAD.DatabaseServices.Xrecord) transaction.GetObject(xRecordId, OpenMode.ForRead)) {
									using (ResultBuffer resultBuffer = currentXRecord.Data) {
										foreach (TypedValue typedValue in resultBuffer) {
											byte[] byteArray = (byte[]) typedValue.Value;
											stream.Write(byteArray, 0, byteArray.Length);
										}
									}
								}

								recordIndex++;
							}
						}
						
						else {
							// Any other object type stored under the key is rejected.
							throw new NotImplementedException();
						}
					}

					finally {
						if(!ReferenceEquals(null, dbObject)) dbObject.Dispose();
					}
				}
			}

			return ReadStatus.Success;
		}

		public virtual ICollection<String> ReadAllKeys() {
			List<String> result = new List<String>();

			using (Transaction transaction = database.TransactionManager.StartTransaction()) {
				using (DBDictionary dictionary = GetUudmDictionary(transaction)) {
					if (!ReferenceEquals(null, dictionary)) {
						foreach (DBDictionaryEntry entry in dictionary) {
							result.Add(entry.Key);
						}
					}
				}
			}

			return result;
		}
		#endregion

		#region IEmbeddedSchemaReader implementation
		public virtual EmbeddedDrawingFiles ReadEmbeddedSchema() {
			using (MemoryStream stream = new MemoryStream()) {
				ReadStatus status = Read(schemaName, stream);

				if(status == ReadStatus.Success) {
					// The stream is rewound because Read leaves it positioned after the last byte
					// written.
					stream.Seek(0, SeekOrigin.Begin);

					XmlSerializer serializer = new XmlSerializer(typeof(EmbeddedDrawingFiles));
					return (EmbeddedDrawingFiles) serializer.Deserialize(stream);
				}
			}

			// Null covers both a missing UUDM dictionary and a missing schema key.
			return null;
		}
		#endregion

		private DBDictionary GetUudmDictionary(Transaction transaction) {
			// The named objects dictionary is disposed on return, while the UUDM dictionary,
			// opened only for read, goes to the caller, which disposes it.
			using (DBDictionary dictionary = (DBDictionary) transaction.GetObject(database.NamedObjectsDictionaryId, OpenMode.ForRead, false)) {
				if (dictionary.Contains(dictionaryName)) {
					ObjectId id = dictionary.GetAt(dictionaryName);
					DBDictionary result = (DBDictionary) transaction.GetObject(id, OpenMode.ForRead);

					return result;
				}

				return null;
			}
		}

		public void Dispose() {
			// WorkingDatabase is cleared only if it still points at this database, so another
			// reader or writer made current later keeps its setting.
			if (ReferenceEquals(HostApplicationServices.WorkingDatabase, database)) {
				HostApplicationServices.WorkingDatabase = null;
			}

			database.Dispose();
			database = null;
		}
	}
}
