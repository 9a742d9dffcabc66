/*
 * Keeps every entity of a feature highlighted together with the pickfirst selection. Each
 * selection change first clears the previous highlights. Then, for each selected entity with valid
 * extended data, the other entities of the same feature class and id are highlighted. Their ids
 * are stored in highlightedBulks under the selected entity's id, and highlightCount is raised by
 * one for each part lit. ClearHighlightBulk reverses one stored entry, unhighlighting its parts
 * and lowering the count.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace Renritor.Map.Gws
{
    /// <summary>
    /// When the pickfirst selection changes, every other entity of each selected feature (the other
    /// parts, rings and holes with its feature class and id) is highlighted with it, and the
    /// features highlighted before are unhighlighted.
    /// </summary>
    internal partial class SelectionHighlighter
    {
        private void EditorEvent_ImpliedSelectionChanged(object sender, EventArgs e)
        {
            Document document = Application.DocumentManager.GetDocument(this.Database);
            if (null == document)
            {
                return;
            }
            // Cleared before the new selection is read, so an empty, failed or oversized selection
            // leaves nothing highlighted.
            this.ClearHighlight();
            PromptSelectionResult result = document.Editor.SelectImplied();
            if (PromptStatus.OK != result.Status || this.IsSelectionTooLarge(result.Value))
            {
                return;
            }
            using (Transaction transaction = this.Database.TransactionManager.StartTransaction())
            {
                foreach (SelectedObject selected in result.Value)
                {
                    this.HighlightBulk(transaction, selected.ObjectId);
                }
                transaction.Commit();
            }
            this.RegenIfQuiescent(document);
        }

        private void HighlightBulk(Transaction transaction, ObjectId objectId)
        {
            // An entity already recorded is skipped, so it is never highlighted or counted twice.
            if (this.highlightedBulks.ContainsKey(objectId))
            {
                return;
            }
            Entity entity = transaction.GetObject(objectId, OpenMode.ForRead) as Entity;
            if (null == entity)
            {
                return;
            }
            GwsXDataHandler handler = new GwsXDataHandler(entity);
            if (!handler.IsValid)
            {
                return;
            }
            List<ObjectId> bulk = new List<ObjectId>();
            foreach (Entity part in this.gwsInterface.FindFeatureEntities(transaction, handler.FeatureClass, handler.Fid, null, OpenMode.ForRead))
            {
                // The selected entity is left out of its own bulk, so clearing the bulk never
                // unhighlights the entity itself. For example, selecting one ring of a three-ring
                // feature stores and counts 2 parts.
                if (part.ObjectId != objectId)
                {
                    part.Highlight();
                    bulk.Add(part.ObjectId);
                    this.highlightCount++;
                }
            }
            this.highlightedBulks[objectId] = bulk;
            this.currentObjectId = objectId;
        }

        private void ClearHighlightBulk(ObjectId objectId)
        {
            List<ObjectId> bulk = this.highlightedBulks[objectId] as List<ObjectId>;
            if (null == bulk)
            {
                return;
            }
            using (Transaction transaction = this.Database.TransactionManager.StartTransaction())
            {
                foreach (ObjectId partId in bulk)
                {
                    ((Entity)transaction.GetObject(partId, OpenMode.ForRead, true)).Unhighlight();
                    this.highlightCount--;
                }
                transaction.Commit();
            }
            if (this.currentObjectId == objectId)
            {
                this.currentObjectId = ObjectId.Null;
            }
        }
    }
}
