using System;
using System.Collections.Generic;
using System.IO;
namespace Autodesk.UUDM.RealDWGEmbedded {
	/// <summary>
	/// Cuts a stream, from its current position to its end, into binary chunks of ChunkSize bytes;
	/// only the last chunk may be shorter. An empty stream gives no chunk.
	/// </summary>
	internal static class ChunkCreator {
		internal const int ChunkSize = 1048576;

		internal static IEnumerable<byte[]> GetChunks(Stream stream) {
			byte[] buffer = new byte[ChunkSize];

			while (true) {
				int filled = 0;
				int read;

				while (filled < ChunkSize && (read = stream.Read(buffer, filled, ChunkSize - filled)) > 0) {
					filled += read;
				}

				if (filled == 0) yield break;

				byte[] chunk = new byte[filled];
				Array.Copy(buffer, chunk, filled);
				yield return chunk;
			}
		}
	}
}
