namespace Autodesk.UUDM.Embedded {
	/// <summary>
	/// Outcome of reading a payload: FileNotExisting when the drawing holds no embedded files at
	/// all, ObjectNotExisting when it holds none under the key.
	/// </summary>
	public enum ReadStatus {
		Success,
		FileNotExisting,
		ObjectNotExisting,
	}
}
