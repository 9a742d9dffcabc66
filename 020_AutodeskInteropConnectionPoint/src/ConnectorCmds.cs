/*
 * Registers two AutoCAD commands. One turns connector tooltips on or off through a keyword prompt.
 * The other prompts for a sub-command keyword and sends control to a private handler that inserts,
 * edits, reorients, connects, disconnects, lists, exports or highlights connector block
 * references. Most handlers start a transaction on the working database, let the user pick a
 * reference through ConnectorUtils.SelectNestedBlock, wrap it in ConnectionPointReferenceUtil and
 * commit at the end. The wrapper reads and writes the connector's data: the attached parent
 * handle, a Guid and a property dictionary. ConnectionPointManager supplies the block definition,
 * XML loading and the connect and disconnect operations.
 */
using System;
using System.Runtime.InteropServices;
using System.Reflection;
using System.Collections.Generic;
using System.Collections.Specialized;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Windows;


[assembly: CommandClass(typeof(Autodesk.Interop.ConnectionPoint.ConnectorCmds))]
namespace Autodesk.Interop.ConnectionPoint
{
  /// <summary>
  /// Defines a set of connector commands and a means to load one of their sub-commands (if any)
  /// Attributes containing Group and Command are declared as part of the method declarations
  /// in the code that follows thereby simplifying maintenance of the sample
  /// </summary>
  public class ConnectorCmds : IExtensionApplication
  {
    /// <summary>
    /// Load hook of IExtensionApplication; it does nothing, and the class keeps no fields, so the
    /// commands rely on no state prepared here.
    /// </summary>
    public void Initialize ()
    {
    }

    /// <summary>
    /// Unload hook; there is nothing to release because the class holds no state.
    /// </summary>
    public void Terminate ()
    {
    }

    /// <summary>
    /// Global command for setting the UI tooltips
    /// </summary>
    [CommandMethod("SelriTra", "ACPTOOLTIPS", "ACPTOOLTIPS", CommandFlags.Modal, null, null, "ACPTOOLTIPS")]
    public void ABCTooltips ()
    {
      Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
      // The prompt's default follows the current state, so pressing Enter keeps tooltips as they
      // are: with tooltips on, the default is the ON keyword and accepting it calls TurnOn again.
      string defaultKeyword = Tooltips.IsOn ? LocalResources.IDS_ABC_KEYWORD_ON : LocalResources.IDS_ABC_KEYWORD_OFF;

      PromptKeywordOptions pko = new PromptKeywordOptions (LocalResources.IDS_ABC_TOOLTIPS_PROMPT, LocalResources.IDS_ABC_TOOLTIPS_KEYWORDS);
      pko.Keywords.Default = defaultKeyword;

      PromptResult pr = ed.GetKeywords (pko);
      string result = pr.StringResult;
      // Any result matching neither keyword, such as a cancelled prompt, leaves tooltips
      // unchanged. The prompt's keywords are ON and OFF, so the case is not compared.
      if( string.Equals (result, LocalResources.IDS_ABC_KEYWORD_ON, StringComparison.OrdinalIgnoreCase) )
      {
        Tooltips.TurnOn ();
      }
      else if (string.Equals (result, LocalResources.IDS_ABC_KEYWORD_OFF, StringComparison.OrdinalIgnoreCase))
      {
        Tooltips.TurnOff ();
      }
    }

    [CommandMethod("SelriTra", "AutodeskConnectionPoint", "AutodeskConnectionPoint", CommandFlags.Modal, null, null, "AutodeskConnectionPoint")]
    public void ABCCommand ()
    {
      // Any exception that a sub-command's own catch does not absorb is shown here in a message
      // box titled with the exception's source, for example a non-runtime exception raised inside
      // the highlight handler.
      try
      {
        Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
        PromptKeywordOptions pko = new PromptKeywordOptions (LocalResources.IDS_ABC_RELEASE_PROMPT, LocalResources.IDS_ABC_RELEASE_KEYWORDS);
        // The sub-command keywords compared below are offered besides the prompt's own.
        foreach (string keyword in new string[] { LocalResources.IDS_ABC_KEYWORD_INSERT, LocalResources.IDS_ABC_KEYWORD_EDIT,
          LocalResources.IDS_ABC_KEYWORD_CHANGE, LocalResources.IDS_ABC_KEYWORD_CONNECT, LocalResources.IDS_ABC_KEYWORD_DISCONNECT,
          LocalResources.IDS_ABC_KEYWORD_LIST, LocalResources.IDS_ABC_KEYWORD_EXPORT, LocalResources.IDS_ABC_KEYWORD_HIGHLIGHT })
          pko.Keywords.Add (keyword);

        PromptResult pr = ed.GetKeywords (pko);
        string result = pr.StringResult;
        // The result is compared against every sub-command keyword in turn. The comparisons are
        // case-sensitive, unlike the tooltips command, and a result equal to none of them runs no
        // handler.
        if( result == LocalResources.IDS_ABC_KEYWORD_INSERT )
        {
          ABCInsert();
        }
        if( result == LocalResources.IDS_ABC_KEYWORD_EDIT )
        {
          ABCEdit ();
        }
        if( result == LocalResources.IDS_ABC_KEYWORD_CHANGE )
        {
          ABCNormal ();
        }
        if (result == LocalResources.IDS_ABC_KEYWORD_CONNECT)
        {
          ABCConnect();
        }
        if (result == LocalResources.IDS_ABC_KEYWORD_DISCONNECT)
        {
          ABCDisconnect();
        }
        if (result == LocalResources.IDS_ABC_KEYWORD_LIST)
        {
          ABCList();
        }
        if (result == LocalResources.IDS_ABC_KEYWORD_EXPORT)
        {
          ABCExport();
        }
        if (result == LocalResources.IDS_ABC_KEYWORD_HIGHLIGHT)
        {
          ABCHighlight();
        }
      }
      catch (System.Exception e)
      {
        System.Windows.Forms.MessageBox.Show(e.Message, e.Source);
      }
    }

    private void ABCInsert ()
    {
      // Stays Null until the user picks the entity that the new connector will be attached to.
      ObjectId parentid = ObjectId.Null;

      Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;

      Database db = HostApplicationServices.WorkingDatabase;
      TransactionManager tm = db.TransactionManager;
      using (Transaction tr = tm.StartTransaction ())
      {
        try
        {
          // Reuses the connector block definition when the drawing already has one and otherwise
          // creates it. If creation also yields Null, the method returns before Commit, and
          // disposing the uncommitted transaction discards the work done in it.
          ObjectId blkdefid = ConnectionPointManager.GetBlockTableRecordId (tr, db);
          if (blkdefid == ObjectId.Null)
          {
            blkdefid = ConnectionPointManager.CreateBlockTableRecord (tr, db);

            if (blkdefid == ObjectId.Null)
              return;
          }

          ed.WriteMessage (LocalResources.IDS_ABC_INSERT + "\r\n");

          BlockTable blockTable = (BlockTable)tm.GetObject (db.BlockTableId, OpenMode.ForRead, false);
          // Opened for write, since CreateBlockReference is given this record together with the
          // transaction.
          BlockTableRecord modelSpaceBlock = (BlockTableRecord)tm.GetObject (blockTable [BlockTableRecord.ModelSpace], OpenMode.ForWrite, false);

          PromptSelectionOptions pso = new PromptSelectionOptions ();
          pso.MessageForAdding = "\n" + LocalResources.IDS_ABC_INSERT_PROMPT;
          // Single-pick settings end the selection after one object, so ids[0] below is the only
          // parent candidate.
          pso.SinglePickInSpace = true;
          pso.SingleOnly = true;

          PromptSelectionResult psres = ed.GetSelection (pso);
          // Cancelling any of the four prompts returns without Commit, so a block definition
          // created above in this transaction is discarded with it.
          if (psres.Status != PromptStatus.OK)
            return;

          ObjectId[] ids = psres.Value.GetObjectIds ();
          parentid = ids [0];

          PromptPointResult insertPtResult = ed.GetPoint ("\n" + LocalResources.IDS_ABC_INSERT_PICKPOINT);
          if (insertPtResult.Status != PromptStatus.OK)
            return;
          PromptPointResult point1 = ed.GetPoint ("\n" + LocalResources.IDS_ABC_DIR_POINT1);
          if (point1.Status != PromptStatus.OK)
            return;
          PromptPointResult point2 = ed.GetPoint ("\n" + LocalResources.IDS_ABC_DIR_POINT2);
          if (point2.Status != PromptStatus.OK)
            return;

          BlockReference blkref = ConnectionPointManager.CreateBlockReference (tr, modelSpaceBlock);
          ConnectionPointReferenceUtil connectorRefUtil = new ConnectionPointReferenceUtil (blkref);

          // The connector is rotated about a vector perpendicular to the picked direction, through
          // the origin, by the angle between that direction and the Z axis. For points (0,0,0) and
          // (0,0,5) the angle is 0 and nothing turns; for (0,0,0) and (3,0,0) it is a quarter turn
          // (π/2).
          Vector3d dir = point1.Value.GetVectorTo (point2.Value);
          double angle = dir.GetAngleTo (Vector3d.ZAxis);
          blkref.TransformBy (Matrix3d.Rotation (angle, dir.GetPerpendicularVector (), Point3d.Origin));
          // Position is assigned after the rotation because the rotation is about the origin and
          // would otherwise move the insertion point as well.
          blkref.Position = insertPtResult.Value;

          //for normal object,set attached to
          connectorRefUtil.AttachedTo = parentid.Handle;

          //set attribute
          Dictionary<string, string> attrValues = connectorRefUtil.GetProperties ();
          // Engineering data is looked up in <FileName>.xml beside the plug-in assembly. If the
          // file is absent or loads no entries, the question is skipped and the connector keeps
          // its default properties.
          Assembly myAssembly = Assembly.GetAssembly (GetType ());
          string myPath = System.IO.Path.GetDirectoryName (myAssembly.Location);
          string xmlpath = System.IO.Path.Combine (myPath, string.Format ("{0}.xml", ConnectionPointManager.FileName));
          Dictionary<string, string> attachedAttrValues = null;
          if (System.IO.File.Exists (xmlpath))
          {
            attachedAttrValues = ConnectionPointManager.LoadProperties (xmlpath);
          }

          if (attachedAttrValues != null && attachedAttrValues.Count > 0)
          {
            PromptKeywordOptions pko = new PromptKeywordOptions (
              "\n" + LocalResources.IDS_ABC_INSERT_ENGDATA_ADD,
              LocalResources.IDS_ABC_KEYWORDS_YES_NO);
            PromptResult pr = ed.GetKeywords (pko);
            string result = pr.StringResult;

            // Only an exact YES answer merges the file data; any other result leaves the defaults
            // untouched and SetProperties is not called.
            if (result == LocalResources.IDS_ABC_KEYWORD_YES)
            {
              //get hidden properties list
              StringCollection hidePropList = ConnectorUtils.GetHiddenProperties ();

              //donot add hidden properties
              foreach (KeyValuePair<string, string> pair in attachedAttrValues)
              {
                // Keys named in the hidden list are skipped. Other keys are added, or overwrite a
                // default of the same name; for example, a file entry Size=20 replaces an existing
                // Size value.
                if (!hidePropList.Contains (pair.Key))
                {
                  attrValues [pair.Key] = pair.Value;
                }
              }

              connectorRefUtil.SetProperties (attrValues);
            }
          }

          // Commit is the only path that keeps the new connector, its rotation and its attached-to
          // handle.
          tr.Commit ();
        }
        catch
        {
          // Any failure is swallowed here without a message, and the abort leaves the drawing
          // without the new connector.
          tr.Abort ();
        }
      }
    }

    private void ABCEdit ()
    {
      Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;

      Database db = HostApplicationServices.WorkingDatabase;
      TransactionManager tm = db.TransactionManager;
      using (Transaction tr = tm.StartTransaction ())
      {
        try
        {
          ObjectId id;
          bool isNested;
          // isNested reports whether the pick went through a nested block; the attribute editor
          // receives it along with the reference.
          ConnectorUtils.SelectNestedBlock ("\n" + LocalResources.IDS_ABC_CONNECTOR_SELECT, out id, out isNested);
          if (id.IsNull)
          {
            return;
          }
          // Opened for write so the dialog can change the reference inside this transaction; the
          // Commit after it keeps those changes.
          DBObject blkrefobj = tm.GetObject (id, OpenMode.ForWrite);
          if (!(blkrefobj is BlockReference))
          {
            return;
          }

          BlockReference blkref = blkrefobj as BlockReference;
          ConnectionPointReferenceUtil connectorRefUtil = new ConnectionPointReferenceUtil (blkref);
          // References that are not valid connectors are ignored, but the transaction still
          // commits with nothing changed.
          if (connectorRefUtil.IsValid)
          {
            AttributeEditor ae = new AttributeEditor (blkref, isNested);
            // ShowDialog is modal, so Commit runs only after the dialog closes.
            ae.ShowDialog ();
          }

          tr.Commit ();
        }
        catch (System.Exception ex)
        {
          ed.WriteMessage ("\n" + ex.Message + "\r\n");
          tr.Abort ();
        }
      }
      // Regen runs after the transaction is disposed, so the display shows the committed state.
      ed.Regen();
    }

    private void ABCExport ()
    {
      Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;

      Database db = HostApplicationServices.WorkingDatabase;
      TransactionManager tm = db.TransactionManager;
      using (Transaction tr = tm.StartTransaction ())
      {
        try
        {
          ObjectId id;
          ConnectorUtils.SelectNestedBlock ("\n" + LocalResources.IDS_ABC_CONNECTOR_SELECT, out id);
          if (id.IsNull)
          {
            return;
          }
          // Read access suffices because the connector's data is only written out to a file.
          DBObject blkrefobj = tm.GetObject (id, OpenMode.ForRead);
          if (!(blkrefobj is BlockReference))
          {
            return;
          }

          BlockReference blkref = blkrefobj as BlockReference;
          ConnectionPointReferenceUtil connectorReUtil = new ConnectionPointReferenceUtil (blkref);
          if (connectorReUtil.IsValid)
          {
            //write to xml file
            Assembly myAssembly = Assembly.GetAssembly (GetType ());
            string myPath = System.IO.Path.GetDirectoryName (myAssembly.Location);
            // Each connector gets its own file, <FileName>_<Guid>.xml beside the assembly, so
            // exporting the same connector again targets the same path.
            string xmlpath = System.IO.Path.Combine (
              myPath, string.Format ("{0}_{1}.xml", ConnectionPointManager.FileName, connectorReUtil.Guid.ToString ()));

            connectorReUtil.SaveToXml (xmlpath);
          }

          // Nothing in the drawing changed, so this Commit only closes the read-only transaction.
          tr.Commit ();
        }
        catch (System.Exception ex)
        {
          ed.WriteMessage ("\n" + ex.Message + "\r\n");
          tr.Abort ();
        }
      }
      ed.Regen();
    }

    private void ABCNormal ()
    {
      Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;

      Database db = HostApplicationServices.WorkingDatabase;
      TransactionManager tm = db.TransactionManager;
      using (Transaction tr = tm.StartTransaction ())
      {
        try
        {
          ObjectId id;
          ConnectorUtils.SelectNestedBlock ("\n" + LocalResources.IDS_ABC_CONNECTOR_SELECT, out id);
          if (id.IsNull)
          {
            return;
          }
          DBObject blkrefobj = tm.GetObject (id, OpenMode.ForWrite);
          if (!(blkrefobj is BlockReference))
          {
            return;
          }

          BlockReference blkref = blkrefobj as BlockReference;
          ConnectionPointReferenceUtil connectorReUtil = new ConnectionPointReferenceUtil (blkref);
          if (!connectorReUtil.IsValid)
            return;

          PromptPointResult point1 = ed.GetPoint ("\n" + LocalResources.IDS_ABC_DIR_POINT1);
          if (point1.Status != PromptStatus.OK)
            return;
          PromptPointResult point2 = ed.GetPoint ("\n" + LocalResources.IDS_ABC_DIR_POINT2);
          if (point2.Status != PromptStatus.OK)
            return;

          // The position is saved, and the reference is reset to a Z-axis normal at the origin.
          // The rotation below then starts from a known orientation instead of adding to the
          // current one, and restoring the position afterwards keeps the insertion point where it
          // was.
          Point3d position = blkref.Position;
          blkref.Normal = Vector3d.ZAxis;
          blkref.Position = Point3d.Origin;

          // Same direction rule as insertion: the rotation angle is measured between the picked
          // direction and the Z axis.
          Vector3d dir = point1.Value.GetVectorTo (point2.Value);
          double angle = dir.GetAngleTo (Vector3d.ZAxis);
          blkref.TransformBy (Matrix3d.Rotation (angle, dir.GetPerpendicularVector (), Point3d.Origin));

          blkref.Position = position;

          tr.Commit ();
        }
        catch
        {
          tr.Abort ();
        }
      }
      ed.Regen();
    }

    private void ABCConnect ()
    {
      Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;

      // No transaction is opened here; Connect receives only the two picked ids. Any exception,
      // including one raised during a selection, is reported as a failed connection. An empty pick
      // returns early and skips the Regen.
      try
      {
        ObjectId thisBlkRefId;
        ConnectorUtils.SelectNestedBlock ("\n " + LocalResources.IDS_ABC_THIS_CONNECTOR_SELECT, out thisBlkRefId);
        if (thisBlkRefId.IsNull)
        {
          return;
        }
        ObjectId thatBlkRefId;
        ConnectorUtils.SelectNestedBlock ("\n " + LocalResources.IDS_ABC_THAT_CONNECTOR_SELECT, out thatBlkRefId);
        if (thatBlkRefId.IsNull)
        {
          return;
        }

        // The first pick is passed as this connector and the second as that connector, in the
        // order the user picked them.
        ConnectionPointManager.Connect (thisBlkRefId, thatBlkRefId);

        ed.WriteMessage ("\n " + LocalResources.IDS_ABC_CONNECT_SUCCEED + "\r\n");
      }
      catch
      {
        ed.WriteMessage ("\n " + LocalResources.IDS_ABC_CONNECT_FAILD + "\r\n");
      }
      ed.Regen();
    }

    private void ABCDisconnect ()
    {
      Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;

      try
      {
        ObjectId blkRefId;
        ConnectorUtils.SelectNestedBlock ("\n" + LocalResources.IDS_ABC_CONNECTOR_SELECT, out blkRefId);
        if (blkRefId.IsNull)
        {
          return;
        }

        // Only one connector is picked, and Disconnect is given just its id.
        ConnectionPointManager.Disconnect (blkRefId);

        ed.WriteMessage ("\n " + LocalResources.IDS_ABC_DISCONNECT_SUCCEED + "\r\n");
      }
      catch
      {
        ed.WriteMessage ("\n " + LocalResources.IDS_ABC_DISCONNECT_FAILD + "\r\n");
      }
      ed.Regen();
    }

    private void ABCList ()
    {
      Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;

      Database db = HostApplicationServices.WorkingDatabase;
      TransactionManager tm = db.TransactionManager;
      using (Transaction tr = tm.StartTransaction ())
      {
        try
        {
          ed.WriteMessage (LocalResources.IDS_ABC_LIST + "\r\n");

          ObjectId id;
          ConnectorUtils.SelectNestedBlock ("\n" + LocalResources.IDS_ABC_CONNECTOR_SELECT, out id);
          if (id.IsNull)
          {
            return;
          }
          DBObject blkrefobj = tm.GetObject (id, OpenMode.ForRead);
          if (!(blkrefobj is BlockReference))
          {
            return;
          }

          BlockReference blkref = blkrefobj as BlockReference;
          ConnectionPointReferenceUtil connectorRefUtil = new ConnectionPointReferenceUtil (blkref);
          if (!connectorRefUtil.IsValid)
            return;

          // Prints the connector block name as a header, then one "key: value" line per entry in
          // the property dictionary, in its enumeration order.
          ed.WriteMessage ("\r\n {0}\r\n", ConnectionPointManager.BlockName);

          Dictionary<string, string> attrs = connectorRefUtil.GetProperties ();
          foreach (KeyValuePair<string, string> pair in attrs)
          {
            ed.WriteMessage (" {0}: {1}\r\n", pair.Key, pair.Value);
          }

          tr.Commit ();
        }
        catch
        {
          // A failure prints the list-failed message and aborts the transaction; Commit is
          // skipped.
          ed.WriteMessage (LocalResources.IDS_ABC_LIST_FAILD + "\r\n");
          tr.Abort ();
        }
      }
      ed.Regen();
    }

    private void ABCHighlight ()
    {
      Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;

      Database db = HostApplicationServices.WorkingDatabase;
      TransactionManager tm = db.TransactionManager;
      using (Transaction tr = tm.StartTransaction ())
      {
        try
        {
          ed.WriteMessage (LocalResources.IDS_ABC_HIGHLIGHT + "\r\n");

          // Holds the last model-space reference whose definition is an external reference. With
          // several xrefs, only the one enumerated last is used for all highlighting through paths
          // below; with none it stays Null.
          ObjectId xrefId = ObjectId.Null;
          BlockTable blockTable = (BlockTable)tm.GetObject (db.BlockTableId, OpenMode.ForRead, false);
          BlockTableRecord modelSpaceBlock = (BlockTableRecord)tm.GetObject (blockTable [BlockTableRecord.ModelSpace], OpenMode.ForRead);

          foreach (ObjectId id in modelSpaceBlock)
          {
            Entity ent = tm.GetObject (id, OpenMode.ForRead) as Entity;
            if (ent != null)
            {
              if (ent is BlockReference)
              {
                BlockReference blkref = ent as BlockReference;

                ObjectId blkdefid = blkref.BlockTableRecord;
                BlockTableRecord blkdef = tm.GetObject (blkdefid, OpenMode.ForRead) as BlockTableRecord;
                if (blkdef != null && blkdef.IsFromExternalReference)
                {
                  xrefId = blkref.ObjectId;
                }
              }
            }
          }

          ObjectId id_normal;
          ConnectorUtils.SelectNestedBlock ("\n" + LocalResources.IDS_ABC_CONNECTOR_SELECT, out id_normal);
          if (id_normal.IsNull)
          {
            return;
          }
          DBObject blkrefobj = tm.GetObject (id_normal, OpenMode.ForWrite);
          if (!(blkrefobj is BlockReference))
          {
            return;
          }

          BlockReference blkref_normal = blkrefobj as BlockReference;
          // The connector test here is by name: any reference whose block name contains
          // ConnectionPointManager.BlockName passes, and IsValid is not checked.
          if (!blkref_normal.Name.Contains (ConnectionPointManager.BlockName))
            return;

          ConnectionPointReferenceUtil connectorReUtil = new ConnectionPointReferenceUtil (blkref_normal);

          // This Guid links the picked connector to the other connectors that the loop below
          // highlights.
          string guid = connectorReUtil.Guid.ToString ();

          Handle parentHandle = connectorReUtil.AttachedTo;
          // The stored handle is resolved in the connector's own database, which is not the
          // current one when the connector lives in an xref.
          ObjectId parentid = blkref_normal.Database.GetObjectId (false, parentHandle, 0);
          blkrefobj = tm.GetObject (parentid, OpenMode.ForWrite);
          Entity e_parent = blkrefobj as Entity;
          // A parent in this drawing is highlighted directly. Otherwise a two-element path, xref
          // reference then parent, highlights the parent as drawn inside that xref.
          if (e_parent.Database == db)
          {
            e_parent.Highlight ();
          }
          else
          {
            ObjectId[] ids = new ObjectId [2];
            ids.SetValue (xrefId, 0);
            ids.SetValue (e_parent.ObjectId, 1);
            FullSubentityPath path = new FullSubentityPath (ids, new SubentityId ());
            blkrefobj = tm.GetObject (xrefId, OpenMode.ForRead);
            Entity entity = blkrefobj as Entity;
            entity.Highlight (path, false);
          }

          ObjectIdCollection childrenids = new ObjectIdCollection ();
          // Collects every reference of the connector block in this drawing, and lets
          // CheckXrefForABC add references from each xref definition, so connectors inside xrefs
          // are compared too.
          foreach (ObjectId id in (SymbolTable)blockTable)
          {
            BlockTableRecord bt = (BlockTableRecord)tm.GetObject (id, OpenMode.ForRead, false);
            if (bt.Name == ConnectionPointManager.BlockName)
              foreach (ObjectId refId in bt.GetBlockReferenceIds (true, true))
                childrenids.Add (refId);

            if (bt.IsFromExternalReference)
              ConnectorUtils.CheckXrefForABC (tm, bt, childrenids);
            bt.Dispose ();
          }
          foreach (ObjectId id in childrenids)
          {
            DBObject obj = tm.GetObject (id, OpenMode.ForRead);
            if( !( obj is BlockReference ) )
              return;
            BlockReference blkref = obj as BlockReference;
            ConnectionPointReferenceUtil connectorReUtilChild = new ConnectionPointReferenceUtil (blkref);

            //check child bref guid ,and highlight
            string guid_Child = connectorReUtilChild.Guid.ToString ();
            // A child matches when its Guid string is non-empty and equal to the picked
            // connector's, so the picked connector can match itself when it is among the collected
            // references.
            if (guid_Child.Length > 0 && guid_Child == guid)
            {
              if (blkref.Database == db)
              {
                blkref.Highlight ();
              }
              else
              {
                ObjectId[] ids = new ObjectId [2];
                ids.SetValue (xrefId, 0);
                ids.SetValue (id, 1);
                FullSubentityPath path = new FullSubentityPath (ids, new SubentityId ());
                blkref.Highlight (path, false);
              }

              //highlight parent
              if (connectorReUtilChild.AttachedTo.ToString ().Length > 0)
              {
                Handle parentH = connectorReUtilChild.AttachedTo;
                ObjectId parentid_Child = blkref.Database.GetObjectId (false, parentH, 0);
                blkrefobj = tm.GetObject (parentid_Child, OpenMode.ForRead);
                Entity e_parentChild = blkrefobj as Entity;
                if (e_parentChild.Database == db)
                {
                  e_parentChild.Highlight ();
                }
                else
                {
                  ObjectId[] ids = new ObjectId [2];
                  ids.SetValue (xrefId, 0);
                  ids.SetValue (e_parentChild.ObjectId, 1);
                  FullSubentityPath path = new FullSubentityPath (ids, new SubentityId ());
                  blkrefobj = tm.GetObject (xrefId, OpenMode.ForRead);
                  Entity entity = blkrefobj as Entity;
                  entity.Highlight (path, false);
                }
              }

            }//end if
          }//end foreach

          tr.Commit ();
        }
        catch (Autodesk.AutoCAD.Runtime.Exception ex)
        {
          // Only AutoCAD runtime exceptions are handled here. Others reach the message box in
          // ABCCommand, and the prompt below is then never shown.
          ed.WriteMessage (LocalResources.IDS_ABC_HIGHLIGHT_EXCEPTION + "\r\n", ex.Message);
          tr.Abort ();
        }
      }

      //press any key to unhighlight
      PromptResult pr = ed.GetString ("\n" + LocalResources.IDS_ABC_PRESS_ANY_KEY);
      // The answer is ignored; the prompt only keeps the highlights on screen until the user
      // responds, after which Regen and UpdateScreen redraw the entities.
      string result = pr.StringResult;
      ed.Regen();
      ed.UpdateScreen();
    }
  }
}
