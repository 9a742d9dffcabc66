/*
 * Tracks highlighting for a selection set in the AutoCAD document that owns the interface's
 * database. The constructor subscribes the instance to that document's implied-selection event,
 * and Dispose(true) removes the subscription again. ClearHighlight walks the stored bulk ids,
 * clears each one and then empties the table. IsSelectionTooLarge caps work at a subentity budget,
 * and RegenIfQuiescent redraws only when the editor is idle.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using System;
using System.Collections;
using System.Runtime.InteropServices;
namespace Renritor.Map.Gws
{
	internal partial class SelectionHighlighter : IDisposable
	{
		private GwsInterface gwsInterface;
		/// <summary>
		/// Keyed by ObjectId, as ClearHighlight casts each key back to one.
		/// </summary>
		private Hashtable highlightedBulks;
		private ObjectId currentObjectId;
		private int highlightCount;
		/// <summary>
		/// Inclusive upper bound for IsSelectionTooLarge: a total of exactly 1000 still passes.
		/// </summary>
		private const int MaxSubentityCount = 1000;
		public SelectionHighlighter(GwsInterface gwsInterface)
		{
			Document document = null;
			// Must be set before the lookup below, because the Database property reads through
			// gwsInterface.
			this.gwsInterface = gwsInterface;
			document = Application.DocumentManager.GetDocument(this.Database);
			// With no open document for the database, no handler is attached and the highlighter
			// gets no selection events.
			if (null != document)
			{
				document.ImpliedSelectionChanged += new EventHandler(this.EditorEvent_ImpliedSelectionChanged);
			}
			this.highlightedBulks = new Hashtable();
			ObjectId objectId = ObjectId.Null;
			this.currentObjectId = objectId;
			this.highlightCount = 0;
		}
		private void UnsubscribeEvents()
		{
			Document document = null;
			document = Application.DocumentManager.GetDocument(this.Database);
			if (null != document)
			{
				// A fresh delegate works for removal because delegates compare equal by target and
				// method.
				document.ImpliedSelectionChanged -= new EventHandler(this.EditorEvent_ImpliedSelectionChanged);
			}
		}
		public Database Database
		{
			get
			{
				Database result = this.gwsInterface.Database;
				return result;
			}
		}
		protected void ClearHighlight()
		{
			IEnumerator enumerator = null;
			enumerator = this.highlightedBulks.Keys.GetEnumerator();
			IDisposable disposable;
			try
			{
				while (enumerator.MoveNext())
				{
					ObjectId objectId = (ObjectId)enumerator.Current;
					this.ClearHighlightBulk(objectId);
				}
			}
			finally
			{
				disposable = (enumerator as IDisposable);
				if (disposable != null)
				{
					disposable.Dispose();
				}
			}
			// The table is emptied only after every key has been visited, so entries are not
			// removed while the keys are being enumerated.
			this.highlightedBulks.Clear();
		}
		private void RegenIfQuiescent(Document document)
		{
			if (document.Editor.IsQuiescent)
			{
				document.Editor.Regen();
			}
		}
		[return: MarshalAs(UnmanagedType.U1)]
		private bool IsSelectionTooLarge(SelectionSet selectionSet)
		{
			int subentityCount;
			int i;
			SelectedSubObject[] array;
			bool result;
			SelectedObject selectedObject = null;
			array = null;
			subentityCount = 0;
			for (i = 0; i < selectionSet.Count; i++)
			{
				selectedObject = selectionSet[i];
				array = selectedObject.GetSubentities();
				if (null != array)
				{
					subentityCount += array.Length;
				}
				else
				{
					// An object that reports no subentity array counts as one. For example, one
					// object with 999 subentities plus two plain objects gives 1001, which is too
					// large.
					subentityCount++;
				}
			}
			if (subentityCount > SelectionHighlighter.MaxSubentityCount)
			{
				result = true;
			}
			else
			{
				result = false;
			}
			return result;
		}
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				// Without this, the document keeps a delegate to this instance and goes on calling
				// its handler.
				this.UnsubscribeEvents();
			}
		}
		public void Dispose()
		{
			this.Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
