/*
 * Sets whether the in-place profile edit button on the roof slab and slab contextual ribbon tabs
 * is enabled, based on the current selection. The host event handler maps the sender tab's id,
 * with its group part removed, to a button id and finds that button. It enables the button only
 * when exactly one slab is selected and one of its styled edges has a fascia or soffit profile.
 */
using System;
using System.Collections.Generic;
using System.Collections;

using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.Windows.Data;
using Autodesk.AutoCAD.Runtime;
using Acap = Autodesk.AutoCAD.ApplicationServices;
using AcDb = Autodesk.AutoCAD.DatabaseServices;
using AcGe = Autodesk.AutoCAD.Geometry;
using AcEd = Autodesk.AutoCAD.EditorInput;
using AecArch = Autodesk.Aec.Arch.DatabaseServices;
using AecGeom = Autodesk.Aec.Arch.Geometry;

namespace Autodesk.Aec.UI.Ribbon
{
	public class SlabEdgeEditProfileInPlace
	{
        public const string RoofSlabEditProfileInPlaceBtn = "AECID_RoofSlabEdgeProfileEdit";
        public const string SlabEditProfileInPlaceBtn = "AECID_SlabEdgeProfileEdit";

		public static void SlabBaseEditProfileInPlaceCmdBtn_HostEvent(Object sender, EventArgs e)
		{
          if (Acap.Application.DocumentManager.MdiActiveDocument == null)   return;
          
          Autodesk.Windows.RibbonTab rt = sender as Autodesk.Windows.RibbonTab;
           if (rt != null)
          {
            string btnId = string.Empty;
            string rtId = AecRibbonServices.removeGroupId(rt.Id);
			// Any other tab id leaves btnId empty, and the handler returns without touching a
			// button.
			if (rtId == RYB_SlabTab_ContainerId)
              btnId = RoofSlabEditProfileInPlaceBtn;
			else if (rtId == RTB_SlabTab_ContainerId)
              btnId = SlabEditProfileInPlaceBtn;
            
            if (btnId == string.Empty)
              return;
          
            Autodesk.Windows.RibbonItem ri2 = rt.FindItem(btnId);
            // If the item is missing or is not a command button, its enabled state is left
            // unchanged.
            if (ri2 is Autodesk.AutoCAD.Ribbon.RibbonCommandButton btn)
              {            
			  bool bEnable = false;
			  {
				  Selection ss = Acap.Application.UIBindings.Collections.Selection;
				  if (ss != null && ss.Count == 1)
				  {
					  // get selected entity and give contextual command
					  AcDb.ObjectId entId = (ss[0] as IDataItem).ObjectId;
					  AcDb.Database db = Acap.Application.DocumentManager.MdiActiveDocument.Database;
					  AcDb.TransactionManager tm = db.TransactionManager;
					  // Nothing is modified, so the transaction is never committed; any exception
					  // aborts it and leaves the button disabled.
					  using (AcDb.Transaction trans = tm.StartOpenCloseTransaction())
					  {
					  try
					  { 
						  using (AecArch.SlabBase slab = trans.GetObject(entId, AcDb.OpenMode.ForRead) as AecArch.SlabBase)
						  {
						  if (slab != null)
						  {
							  AecGeom.SlabFace face = slab.Face;
							  // Stops at the first qualifying edge; edges without a style, or
							  // whose style is not a slab edge style, are skipped.
							  for (int idx = 0, n = face.EdgeCount; idx < n; idx++)
							  {
								  AecGeom.SlabEdge edge = face.EdgeAt(idx);
								  if (edge == null || !edge.HasStyle) continue;
								  using (AecArch.SlabEdgeStyle style = trans.GetObject(edge.StyleId, AcDb.OpenMode.ForRead) as AecArch.SlabEdgeStyle)
								  {
								  if (style == null) continue;
								  if ((style.HasFascia && style.FasciaProfileId != AcDb.ObjectId.Null) ||
									  (style.HasSoffit && style.SoffitProfileId != AcDb.ObjectId.Null))
								  {
									  bEnable = true;
									  break;
								  }
								  }
							  }
						  }
						  }
					  }
					  catch
					  {
						  if (trans != null)
							  trans.Abort();
					  }
					  }
				  }
			  }
			  // This runs on every event, so changing the selection away from a qualifying slab
			  // disables the button again.
			  btn.IsEnabled = bEnable;
		  }
          }
		}

        /// <summary>
        /// Compares the id exactly against the two tab ids, without removing a group part as the
        /// handler does.
        /// </summary>
        public static bool Contain(string tabId)
        {
          IList tabSet = SlabBaseTabSet;
          return tabSet.Contains(tabId);
        }

        private const string RYB_SlabTab_ContainerId = "AECID_Contextual_RoofSlabTab";

        private const string RTB_SlabTab_ContainerId = "AECID_Contextual_SlabTab";

        private static readonly string[] SlabBaseTabSet = new [] { RYB_SlabTab_ContainerId, RTB_SlabTab_ContainerId };
    }
}
