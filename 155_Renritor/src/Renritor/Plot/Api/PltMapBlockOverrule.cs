using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Runtime;
using Renritor.Collections.Generic;

namespace Renritor.Plot.Api
{
	public class PltMapBlockOverrule : DrawableOverrule
	{
		private static PltMapBlockOverrule instance;
		private static object syncRoot;
		private static MultiHashMap<Document, ObjectId, HashSet<ObjectId>> overruledBlockRefs;
		private static HashMap<Document, MultiHashMap<ObjectId, ObjectId, HashSet<ObjectId>>> visibleViewportsByDocument;
		private static MultiHashMap<Document, ObjectId, HashSet<ObjectId>> shownBlockRefs;

		static PltMapBlockOverrule()
		{
			overruledBlockRefs = new MultiHashMap<Document, ObjectId, HashSet<ObjectId>>(ContainerManipulators.HashSetManipulator<ObjectId>.Instance);
			visibleViewportsByDocument = new HashMap<Document, MultiHashMap<ObjectId, ObjectId, HashSet<ObjectId>>>();
			shownBlockRefs = new MultiHashMap<Document, ObjectId, HashSet<ObjectId>>(ContainerManipulators.HashSetManipulator<ObjectId>.Instance);
			syncRoot = new object();
			instance = new PltMapBlockOverrule();
		}

		private PltMapBlockOverrule()
		{
		}

		public static PltMapBlockOverrule Instance
		{
			get
			{
				PltMapBlockOverrule pOverrule = instance;
				return pOverrule;
			}
		}

		public override void ViewportDraw(Drawable drawable, ViewportDraw viewportDraw)
		{
			Document pDocMgd = null;
			BlockReference pBlkRef = null;
			bool fShowOnAllVp = false;
			System.Collections.Generic.ICollection<ObjectId> pVisibleViewports = null;
			pDocMgd = Application.DocumentManager.MdiActiveDocument;

			ObjectId idCurrentVp = pDocMgd.Editor.CurrentViewportObjectId;

			pBlkRef = drawable as BlockReference;

			if (null == pBlkRef)
			{
				base.ViewportDraw(drawable, viewportDraw);
			}
			else if (!IsVisible(pDocMgd, pBlkRef, ref fShowOnAllVp, ref pVisibleViewports))
			{
				base.ViewportDraw(drawable, viewportDraw);
			}
			// If we haven't an active viewport object ID (e.g. we're in modelspace)
			// then we need to decide whether to display our blockrefs or not.
			else if (idCurrentVp.IsNull)
			{
				// Draw blockref only if it's flagged as shown.
				if (fShowOnAllVp)
				{
					base.ViewportDraw(drawable, viewportDraw);
				}
			}
			else
			{
				// If we have an active viewport object ID then we'll only draw
				// our blockref if it has no viewport visibility settings
				// or the set of viewports it has been made visible against contains
				// the current viewport object ID.
				bool fDraw =
					null == pVisibleViewports
					|| pVisibleViewports.Contains(idCurrentVp);
				if (fDraw)
				{
					base.ViewportDraw(drawable, viewportDraw);
				}
			}
		}

		public override bool WorldDraw(Drawable drawable, WorldDraw worldDraw)
		{
			Document pDocMgd = null;
			BlockReference pBlkRef = null;
			pDocMgd = Application.DocumentManager.MdiActiveDocument;

			pBlkRef = drawable as BlockReference;

			if (null == pBlkRef)
			{
				return base.WorldDraw(drawable, worldDraw);
			}

			// Managed block references return false so AutoCAD calls ViewportDraw, where
			// visibility is decided per viewport.
			if (!IsVisible(pDocMgd, pBlkRef))
			{
				return base.WorldDraw(drawable, worldDraw);
			}
			else
			{
				return false;
			}
		}

		public override bool IsApplicable(RXObject overruledSubject)
		{
			BlockReference pBlkRef = null;
			pBlkRef = overruledSubject as BlockReference;

			if (null == pBlkRef)
			{
				return false;
			}

			// The overrule applies only to block references registered for the active document;
			// all others keep default drawing.
			return IsVisible(Application.DocumentManager.MdiActiveDocument, pBlkRef);
		}

		internal static void SetViewportVisibility(Document targetDoc, ObjectId blockRefId, bool show, System.Collections.Generic.ICollection<ObjectId> visibleViewports)
		{
			if (null == targetDoc)
			{
				throw new ArgumentNullException("targetDoc");
			}
			if (null == visibleViewports)
			{
				throw new ArgumentNullException("visibleViewports");
			}
			if (blockRefId.IsNull)
			{
				throw new ArgumentException("Parameter must not be a NULL object ID", "blockRefId");
			}

			// Every access to the three maps takes syncRoot, keeping a block's registration,
			// viewport list and shown flag consistent for readers.
			using (new GcRootHandle(syncRoot))
			{
				// Keep a list of every block reference we've affected
				overruledBlockRefs.PutValue(targetDoc, blockRefId);

				MultiHashMap<ObjectId, ObjectId, HashSet<ObjectId>> sDocVisibleViewports = null;
				// The first call for a document creates its viewport map; later calls replace this
				// block's previous viewport list instead of merging into it.
				if (!visibleViewportsByDocument.TryGetValue(targetDoc, ref sDocVisibleViewports))
				{
					sDocVisibleViewports = new MultiHashMap<ObjectId, ObjectId, HashSet<ObjectId>>(ContainerManipulators.HashSetManipulator<ObjectId>.Instance);
					visibleViewportsByDocument.Add(targetDoc, sDocVisibleViewports);
				}
				else
				{
					// Remove any existing visibility settings for this blockref ID.
					sDocVisibleViewports.Remove(blockRefId);
				}

				// Add new visibility settings for this blockref ID.
				sDocVisibleViewports.PutValues(blockRefId, visibleViewports);

				// The shown flag only affects drawing in model space, where there is no current
				// viewport ID.
				if (show)
				{
					shownBlockRefs.PutValue(targetDoc, blockRefId);
				}
				else
				{
					shownBlockRefs.RemoveValue(targetDoc, blockRefId);
				}
			}
		}

		internal static void ResetBlockReference(Document targetDoc, ObjectId blockRefId)
		{
			if (null == targetDoc)
			{
				throw new ArgumentNullException("targetDoc");
			}
			if (blockRefId.IsNull)
			{
				throw new ArgumentException("Parameter must not be a NULL object ID", "blockRefId");
			}

			using (new GcRootHandle(syncRoot))
			{
				// Keep a list of every block reference we've affected
				overruledBlockRefs.PutValue(targetDoc, blockRefId);

				shownBlockRefs.RemoveValue(targetDoc, blockRefId);
			}
		}

		/// <summary>
		/// Clears all state for a closing document so its block IDs are not matched against later
		/// drawings.
		/// </summary>
		internal static void RemoveDocument(Document targetDoc)
		{
			if (null == targetDoc)
			{
				throw new ArgumentNullException("targetDoc");
			}

			using (new GcRootHandle(syncRoot))
			{
				overruledBlockRefs.Remove(targetDoc);
				visibleViewportsByDocument.Remove(targetDoc);
				shownBlockRefs.Remove(targetDoc);
			}
		}

		// Determines whether the blockref is one of the block references
		// we have affected in the given document.
		private static bool IsVisible(Document doc, BlockReference blockRef)
		{
			bool isOverruled;
			using (new GcRootHandle(syncRoot))
			{
				ObjectId blockRefId = blockRef.ObjectId;
				isOverruled = overruledBlockRefs.ContainsValue(doc, blockRefId);
			}
			return isOverruled;
		}

		// Determines whether the blockref is one of the block references
		// we have affected and if it is, retrieves any visibility settings we have.
		// visibleViewports will be set to null if the document does not
		// have any viewport visibility settings, otherwise it will contain
		// a collection of viewport object IDs. If the collection is empty then
		// the block reference is hidden in all viewports.
		private static bool IsVisible(Document doc, BlockReference blockRef, ref bool showOnAllViewports, ref System.Collections.Generic.ICollection<ObjectId> visibleViewports)
		{
			System.Collections.Generic.ICollection<ObjectId> pGisVp = null;
			MultiHashMap<ObjectId, ObjectId, HashSet<ObjectId>> sDocVisibleViewports = null;

			// Outputs are reset first so an unmanaged block reference reports not shown and null
			// viewports, which callers treat as no restriction.
			showOnAllViewports = false;
			visibleViewports = null;

			using (new GcRootHandle(syncRoot))
			{
				ObjectId blockRefId = blockRef.ObjectId;

				if (!overruledBlockRefs.ContainsValue(doc, blockRefId))
				{
					return false;
				}

				showOnAllViewports = shownBlockRefs.ContainsValue(doc, blockRefId);

				// Once any block in the document has settings, a managed block without its own
				// entry gets an empty set and is hidden in every viewport.
				if (visibleViewportsByDocument.TryGetValue(doc, ref sDocVisibleViewports))
				{
					// We have viewport visibility settings
					HashSet<ObjectId> visibleSet = new HashSet<ObjectId>();
					visibleViewports = visibleSet;
					if (sDocVisibleViewports.TryGetValue(blockRefId, ref pGisVp))
					{
						foreach (ObjectId viewportId in pGisVp)
						{
							visibleSet.Put(viewportId);
						}
					}
				}
			}
			return true;
		}
	}
}
