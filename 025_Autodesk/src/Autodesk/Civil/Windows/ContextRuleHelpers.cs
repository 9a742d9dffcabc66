namespace Autodesk.Civil.Windows
{
  using Autodesk.AutoCAD.DatabaseServices;
  using Autodesk.AutoCAD.EditorInput;
  using Autodesk.AutoCAD.Ribbon;
  using Autodesk.AutoCAD.Runtime;
  using Autodesk.AutoCAD.Windows.Data;
  using Autodesk.Civil.ApplicationServices;
  using Autodesk.Civil.Land.DatabaseServices;
  using Autodesk.Civil.PipeNetwork.DatabaseServices;
  using Autodesk.Civil.Roadway.DatabaseServices;
  using Autodesk.Windows;
  using Autodesk.Civil.DatabaseServices;
  using ApplicationServices = Autodesk.AutoCAD.ApplicationServices;
  using DBObject = Autodesk.AutoCAD.DatabaseServices.DBObject;

  /// <summary>
  /// Helper functions to determine various conditions to be used in context rules
  /// </summary>
  public class ContextRuleHelpers
  {
    /// <summary>
    /// General helper function to check if there is an acive document.
    /// This should be used be every subsequence context rule.
    /// </summary>
    /// <returns>true if there is an active document.</returns>
    public static bool HasActiveDocument()
    {
      return (ApplicationServices.Application.DocumentManager.MdiActiveDocument != null);
    }

    /// <summary>
    /// Check to see if the object item is of specific type
    /// </summary>
    /// <typeparam name="T">Specific object type</typeparam>
    /// <param name="dbId">The object id to check</param>
    /// <returns></returns>
    public static bool IsDerivedFrom<T>(ObjectId dbId)
    {
      return IsDerivedFrom(dbId, typeof(T));
    }

    /// <summary>
    /// Check to see if the object item is of specific type
    /// </summary>
    /// <param name="dbId">The object id to check</param>
    /// <param name="baseType">Specific object type</param>
    /// <returns></returns>
    public static bool IsDerivedFrom(ObjectId dbId, System.Type baseType )
    {
      // A LabelGroup match must exclude Label classes, because Label classes also pass the
      // LabelGroup class test; without the second test single labels would count as label groups.
      if (baseType == typeof(LabelGroup))
      {
        return (dbId.ObjectClass.IsDerivedFrom(RXObject.GetClass(baseType))
            && !dbId.ObjectClass.IsDerivedFrom(RXObject.GetClass(typeof(Label))));
      }
      else
      {
        return dbId.ObjectClass.IsDerivedFrom(RXObject.GetClass(baseType));
      }
    }

    /// <summary>
    /// Check to see if the selection contains ONLY specificly specified items
    /// </summary>
    /// <param name="selection">The selection to check</param>
    /// <param name="baseTypes">Base types to check (IsSubclassOf() will be used)</param>
    /// <returns>true if only contains specificly specified items</returns>
    public static bool ContainsOnlyWithDerivedClass(
        Selection selection,
        params System.Type[] baseTypes)
    {
      // An empty selection or an empty type list gives false; otherwise true unless some non-null
      // item matches none of the types. Null ids are skipped, so a selection of only null ids
      // gives true.
      bool bRet = (selection.Count > 0) && (baseTypes.Length > 0);
      ObjectId objId;
      foreach (IDataItem obj in selection)
      {
        objId = obj.ObjectId;
        if (objId.IsNull == false)
        {
          bool bHasDerivedType = false;
          foreach (System.Type type in baseTypes)
          {
            if (IsDerivedFrom(objId, type))
            {
              bHasDerivedType = true;
              break;
            }
          }

          if (bHasDerivedType == false)
          {
            bRet = false;
            break;
          }
        }
      }

      return bRet;
    }

    /// <summary>
    /// Check to see if the selection contains ONLY specificly non-derived classes specified items
    /// </summary>
    /// <param name="selection">The selection to check</param>
    /// <param name="types">Base non-derived types to check (IsSubclassOf() will NOT be used)</param>
    /// <returns>true if only contains specificly specified items</returns>
    public static bool ContainsOnlyWithoutDerivedClass(
        Selection selection,
        params System.Type[] types)
    {
      // Same rules as ContainsOnlyWithDerivedClass, except that the runtime class must equal one
      // of the given classes exactly; subclasses do not match.
      bool bRet = (selection.Count > 0) && (types.Length > 0);
      ObjectId objId;
      foreach (IDataItem obj in selection)
      {
        objId = obj.ObjectId;
        if (objId.IsNull == false)
        {
          bool bHasDerivedType = false;
          foreach (System.Type type in types)
          {
            if (objId.ObjectClass == RXObject.GetClass(type))
            {
              bHasDerivedType = true;
              break;
            }
          }

          if (bHasDerivedType == false)
          {
            bRet = false;
            break;
          }
        }
      }

      return bRet;
    }

    /// <summary>
    /// Check to see if the selection contains ONLY specificly specified items with MGD APIs
    /// </summary>
    /// <param name="selection">The selection to check</param>
    /// <param name="baseTypes">Base types to check (IsSubclassOf() will be used)</param>
    /// <returns>true if only contains specificly specified items</returns>
    public static bool ContainsOnlyWithDerivedClassMgd(
        Selection selection,
        params System.Type[] baseTypes)
    {
      bool bRet = (selection.Count > 0) && (baseTypes.Length > 0);
      ObjectId objId;
      foreach (IDataItem obj in selection)
      {
        objId = obj.ObjectId;
        if (objId.IsNull == false)
        {
          System.Type currType = null;
          // Each non-null item opens its own transaction to read its managed type; this needs an
          // active document, and that is not checked here.
          Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
          using (Transaction tr = db.TransactionManager.StartTransaction())
          {
            DBObject dbObj = tr.GetObject(objId, OpenMode.ForRead);
            currType = dbObj.GetType();
            tr.Commit();
          }

          bool bHasDerivedType = false;
          foreach (System.Type type in baseTypes)
          {
            // A type matches itself or any managed subclass of it.
            if (currType == type || currType.IsSubclassOf(type))
            {
              bHasDerivedType = true;
              break;
            }
          }

          if (bHasDerivedType == false)
          {
            bRet = false;
            break;
          }
        }
      }

      return bRet;
    }

    /// <summary>
    /// Check to see if the selection contains ONLY specificly non-derived classes specified items with MGD APIs
    /// </summary>
    /// <param name="selection">The selection to check</param>
    /// <param name="types">Base non-derived types to check (IsSubclassOf() will NOT be used)</param>
    /// <returns>true if only contains specificly specified items</returns>
    public static bool ContainsOnlyWithoutDerivedClassMgd(
        Selection selection,
        params System.Type[] types)
    {
      bool bRet = (selection.Count > 0) && (types.Length > 0);
      ObjectId objId;
      foreach (IDataItem obj in selection)
      {
        objId = obj.ObjectId;
        if (objId.IsNull == false)
        {
          System.Type currType = null;
          Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
          using (Transaction tr = db.TransactionManager.StartTransaction())
          {
            DBObject dbObj = tr.GetObject(objId, OpenMode.ForRead);
            currType = dbObj.GetType();
            tr.Commit();
          }

          bool bHasDerivedType = false;
          foreach (System.Type type in types)
          {
            // Only an exact managed type matches; subclasses fail.
            if (currType == type)
            {
              bHasDerivedType = true;
              break;
            }
          }

          if (bHasDerivedType == false)
          {
            bRet = false;
            break;
          }
        }
      }

      return bRet;
    }

    /// <summary>
    /// Checks whether the given ribbon tab is visible
    /// </summary>
    /// <param name="strTabId"></param>
    /// <returns></returns>
    public static bool IsTabVisible(string strTabId)
    {
      bool bRet = false;
      // Returns false when the ribbon or the tab is not present, not only when the tab is hidden.
      RibbonControl ribControl = (RibbonServices.RibbonPaletteSet != null) ? RibbonServices.RibbonPaletteSet.RibbonControl : null;
      if (ribControl != null)
      {
        RibbonTab Tab = ribControl.FindTab(strTabId);
        if (Tab != null)
        {
          bRet = Tab.IsVisible;
        }
      }

      return bRet;
    }

    /// <summary>
    /// Check to see if "SectionView" editor command is running
    /// </summary>
    public static bool IsCorridorSectionEditorCommandActive()
    {
      bool bRet = false;

      ApplicationServices.Document doc = ApplicationServices.Application.DocumentManager.MdiActiveDocument;
      if (doc != null)
      {
        // Both the document and its database must be present before the Civil document flag is
        // read.
        Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
        if (db != null)
        {
          bRet = CivilApplication.ActiveDocument.IsCorridorSectionViewActive;
        }
      }

      return bRet;
    }

    public static bool IsDriveCommandActive()
    {
      bool bRet = false;

      ApplicationServices.Document doc = ApplicationServices.Application.DocumentManager.MdiActiveDocument;
      if (doc != null)
      {
        Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
        if (db != null)
        {
          bRet = CivilApplication.ActiveDocument.IsDriveActive;
        }
      }

      return bRet;
    }

    public static bool ContainsOnlyReferenceEnts(Selection selection)
    {
      // Starts true, so an empty selection, null ids and non-Civil entities all count as reference
      // entities; only a Civil entity that is not a reference object gives false.
      bool bRet = true;

      Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
      TransactionManager tm = db.TransactionManager;
      using (Transaction tr = tm.StartTransaction())
      {
        foreach (object item in selection)
        {
          IDataItem dataItem = item as IDataItem;
          if (dataItem != null)
          {
            ObjectId dbId = dataItem.ObjectId ;
            if (dbId != ObjectId.Null)
            {
              // The last argument opens erased objects too, so an erased Civil entity is still
              // tested.
              Autodesk.Civil.DatabaseServices.Entity ent = tr.GetObject(dbId, OpenMode.ForRead, false, true) as Autodesk.Civil.DatabaseServices.Entity;
              if (ent != null )
              {
                if (ent.IsReferenceObject == false)
                {
                  bRet = false;
                  break;
                }
              }
            }
          }
        } // not really needed to commit transaction here
      }

      return bRet;
    }

    private static bool IsSpecificAlignment(Selection selection, AlignmentType alignType)
    {
      bool bRet = true;

      Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
      TransactionManager tm = db.TransactionManager;
      using (Transaction tr = tm.StartTransaction())
      {
        foreach (object item in selection)
        {
          // Every item must be an IDataItem that is an alignment; a non-alignment gives false.
          // A null id gives false. An empty selection gives
          // true.
          ObjectId dbId = (item as IDataItem).ObjectId;

          if (dbId != ObjectId.Null)
          {
            Alignment align = tr.GetObject(dbId, OpenMode.ForRead) as Alignment;
            if (align == null || align.AlignmentType != alignType)
            {
              bRet = false;
              break;
            }
          }
          else
          {
            bRet = false;
            break;
          }
        }

        tr.Commit();
      }

      return bRet;
    }

    /// <summary>
    /// Checks if selection contains only alignments of specific type 'Centerline'
    /// </summary>
    /// <param name="selection"></param>
    /// <returns></returns>
    public static bool IsCenterLineAlignment(Selection selection)
    {
      return IsSpecificAlignment(selection, AlignmentType.Centerline);
    }

    /// <summary>
    /// Checks if selection contains only alignments of specific type 'Offset'
    /// </summary>
    /// <param name="selection"></param>
    /// <returns></returns>
    public static bool IsOffsetAlignment(Selection selection)
    {
      return IsSpecificAlignment(selection, AlignmentType.Offset);
    }

    /// <summary>
    /// Checks if selection contains only alignments of specific type 'CurbReturn'
    /// </summary>
    /// <param name="selection"></param>
    /// <returns></returns>
    public static bool IsCurbReturnAlignment(Selection selection)
    {
      return IsSpecificAlignment(selection, AlignmentType.CurbReturn);
    }

    /// <summary>
    /// Checks if selection contains only alignments of specific type 'Misc'
    /// </summary>
    /// <param name="selection"></param>
    /// <returns></returns>
    public static bool IsMiscAlignment(Selection selection)
    {
      // The "Misc" check tests for AlignmentType.Utility.
      return IsSpecificAlignment(selection, AlignmentType.Utility);
    }

    public static bool IsFromPolyline(object subassembly)
    {
      bool bRetMe = false;

      IDataItem dataItem = subassembly as IDataItem;
      if (dataItem != null)
      {
        Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
          Subassembly subass = tr.GetObject(dataItem.ObjectId, OpenMode.ForRead) as Subassembly;
          if (subass != null)
          {
            // Exceptions from reading the geometry generator are swallowed, and the result stays
            // false.
            try
            {
              bRetMe = (subass.GeometryGenerator.GeometryGenerateMode == SubassemblyGeometryGenerateMode.PolylineOnly);
            }
            catch (System.Exception)
            {
            }
          }

          tr.Commit();
        }
      }

      return bRetMe;
    }

    public static bool HasParentAssembly(object subassembly)
    {
      bool bRetMe = false;

      IDataItem dataItem = subassembly as IDataItem;
      if (dataItem != null)
      {
        Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
          Subassembly subass = tr.GetObject(dataItem.ObjectId, OpenMode.ForRead) as Subassembly;
          if (subass != null)
          {
            // True only when the subassembly is attached to an assembly; a non-subassembly or a
            // non-IDataItem gives false.
            bRetMe = (subass.AssemblyId != ObjectId.Null);
          }

          tr.Commit();
        }
      }

      return bRetMe;
    }

    /// <summary>
    /// Checks the selection and determines if they all belong to the same assembly. 
    /// Return true if all the subassemblies belongs to the same assessmbly.
    /// Return false if the selection contains other className except for assembly and subassembly.
    /// </summary>
    /// <param name="selection"></param>
    /// <returns></returns>
    public static bool ContainsSubassembliesOfSameAssembly(Selection selection, bool mustSelectParentAssembly)
    {

        ObjectId assemblyId = ObjectId.Null;
        ObjectId subassemblyParentId = ObjectId.Null;

        Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
        TransactionManager tm = db.TransactionManager;
        using (Transaction tr = tm.StartTransaction())
        {
            foreach (IDataItem obj in selection)
            {
                ObjectId id = obj.ObjectId;
                if (id == ObjectId.Null)
                    continue;

                // At most one assembly may be selected; a second one gives false right away.
                if (IsDerivedFrom<Assembly>(id))
                {
                    if (assemblyId == ObjectId.Null)
                    {
                        assemblyId = id;
                    }
                    else
                    {
                        return false; // multiple assemblies selected
                    }

                    continue;
                }
                else if (IsDerivedFrom<Subassembly>(id))
                {
                    Subassembly subass = tr.GetObject(id, OpenMode.ForRead) as Subassembly;
                    if (subass == null)
                        continue;

                    // A subassembly without an assembly makes the whole check fail, whatever
                    // mustSelectParentAssembly is.
                    if (subass.AssemblyId == ObjectId.Null)
                        return false;

                    if (subassemblyParentId == ObjectId.Null)
                    {
                        subassemblyParentId = subass.AssemblyId;
                    }
                    else
                    {
                        if (subassemblyParentId == subass.AssemblyId)
                            continue;
                        else
                            return false; // parent for this subassemby is diff from others
                    }
                }
                else
                {
                    return false; // other entities selected
                }
            }

            tr.Commit();
        }

     // When the parent is required, the one selected assembly must be the parent shared by the
     // subassemblies; a selection with no subassemblies gives false.
     if (mustSelectParentAssembly)
     {
       if (subassemblyParentId != ObjectId.Null )
       {
         return (subassemblyParentId == assemblyId);
       }
       return false;
     }
     else
     {
        // Otherwise there must be subassemblies and no assembly selected at all. Example: two
        // subassemblies of one assembly give true, but the same two plus that assembly give false.
        if (subassemblyParentId != ObjectId.Null && assemblyId == ObjectId.Null)
            return true;
     }
   
        return false;
    }

    /// <summary>
    /// Checks to see if the current selection set has a mass haul view that owns a mass haul line selected
    /// </summary>
    public static bool IsMHLinthisMHV()
    {
      bool bRet = false;

      Editor ed = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor;
      PromptSelectionResult selRes =
              ed.SelectImplied();
      if (selRes.Status == PromptStatus.OK)
      {
        SelectionSet selSet = selRes.Value;
        // Only exactly two implied-selection objects are tested, in either order: a mass haul view
        // and the line it owns.
        if (selSet.Count != 2)
        {
          bRet = false;
        }
        else
        {
          Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
          TransactionManager tm = db.TransactionManager;
          using (Transaction tr = tm.StartTransaction())
          {
            ObjectId mhLineId = ObjectId.Null;
            ObjectId mhId = ObjectId.Null;
            // Here IsDerivedFrom reads class information only; the view is opened afterwards to
            // compare its line id.
            if (IsDerivedFrom<MassHaulView>(selSet[0].ObjectId) &&
                IsDerivedFrom<MassHaulLine>(selSet[1].ObjectId))
            {
              mhId = selSet[0].ObjectId;
              mhLineId = selSet[1].ObjectId;
            }
            else if (IsDerivedFrom<MassHaulView>(selSet[1].ObjectId) &&
                     IsDerivedFrom<MassHaulLine>(selSet[0].ObjectId))
            {
              mhId = selSet[1].ObjectId;
              mhLineId = selSet[0].ObjectId;
            }

            if (!mhLineId.IsNull && !mhId.IsNull)
            {
              MassHaulView mh = tr.GetObject(mhId, OpenMode.ForRead) as MassHaulView;
              if (mh != null)
              {
                if (mh.MassHaulLineId == mhLineId)
                {
                  bRet = true;
                }
              }
            }

            tr.Commit();
          }
        }
      }

      return bRet;
    }

    /// <summary>
    /// Checks to see if the current selected sample lines all belong to the same sample line group
    /// </summary>
    public static bool IsSLinSLG(Selection selection)
    {
      bool bRet = true;

      Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
      TransactionManager tm = db.TransactionManager;
      using (Transaction tr = tm.StartTransaction())
      {
        ObjectId sltGroup = ObjectId.Null;
        foreach (System.ComponentModel.ICustomTypeDescriptor item in selection)
        {
          ObjectId sltId = (item as IDataItem).ObjectId;
          if (sltId != ObjectId.Null)
          {
            // Every item must be a sample line with a non-null id; a null id or any other object
            // ends the check with false. An empty selection gives true.
            SampleLine sl = tr.GetObject(sltId, OpenMode.ForRead) as SampleLine;
            if (sl != null)
            {
              // The first line's group is taken as the reference for the rest.
              if (sltGroup == ObjectId.Null)
              {
                sltGroup = sl.GroupId;
                continue;
              }
              else if (sltGroup == sl.GroupId)
              {
                continue;
              }
              else
              {
                bRet = false;
                break;
              }
            }
            bRet = false;
            break;
          }
          bRet = false;
          break;
        }

        tr.Commit();
      }

      return bRet;
    }

    public static bool IsSurveyPoint(Selection selection)
    {

      bool bRetMe = false;

      Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
      using (Transaction tr = db.TransactionManager.StartTransaction())
      {
        foreach (object item in selection)
        {
          IDataItem dataItem = item as IDataItem;
          if (dataItem != null)
          {
            // Items whose ids are not points are skipped. The result is true only if at least one
            // point was seen and every point is a survey point.
            PointEntity pent = tr.GetObject(dataItem.ObjectId, OpenMode.ForRead) as PointEntity;
            if (pent != null)
            {
              if (pent.IsSurveyPoint)
              {
                bRetMe = true;
              }
              else
              {
                bRetMe = false;
                break;
              }
            }
          }
        }

        tr.Commit();
      }

      return bRetMe;
    }

    /// <summary>
    /// Checks to see if the current selected Section view group includes all Section View sheets and Section View Items
    /// </summary>
    public static bool IsSectionInTheView()
    {
      // Any outcome other than one section view plus one section, in either order, with matching
      // parents sets false.
      bool bRet = true;

      Editor ed = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor;
      PromptSelectionResult selRes = ed.SelectImplied();

      if (selRes.Status == PromptStatus.OK)
      {
        SelectionSet selSet = selRes.Value;
        if (selSet.Count == 2)
        {
          Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
          TransactionManager tm = db.TransactionManager;
          using (Transaction tr = tm.StartTransaction())
          {
            SectionView sectionView = null;
            Autodesk.Civil.Land.DatabaseServices.Section topSectionItem = null;
            sectionView = (tr.GetObject(selSet[0].ObjectId, OpenMode.ForRead)) as SectionView;
            if (sectionView != null)
            {
              topSectionItem = (tr.GetObject(selSet[1].ObjectId, OpenMode.ForRead)) as Autodesk.Civil.Land.DatabaseServices.Section;
            }
            else
            {
              sectionView = (tr.GetObject(selSet[1].ObjectId, OpenMode.ForRead)) as SectionView;
              topSectionItem = (tr.GetObject(selSet[0].ObjectId, OpenMode.ForRead)) as Autodesk.Civil.Land.DatabaseServices.Section;
            }

            if ((sectionView != null) && (topSectionItem != null))
            {
              // The view's ParentEntityId is compared with the section's ParentId.
              if (sectionView.ParentEntityId == topSectionItem.ParentId)
              {
                bRet = true;
              }
              else
              {
                bRet = false;
              }
            }
            else
            {
              bRet = false;
            }

            tr.Commit();
          }
        }
        else
        {
          bRet = false;
        }
      }
      else
      {
        bRet = false;
      }

      return bRet;
    }

    /// <summary>
    /// Checks to see if the current selected Sample line group includes
    /// all the same section View Sheest
    /// </summary>
    public static bool IsSameSectionType(Selection selection)
    {
      // True when the selection holds at most one class; see HasMoreThanOneTypes.
      return !HasMoreThanOneTypes(selection);
    }

    /// <summary>
    /// Checks if selection contains more than one type
    /// </summary>
    /// <param name="selection"></param>
    /// <returns></returns>
    public static bool HasMoreThanOneTypes(Selection selection)
    {
      bool bRetMe = false;

      // Zero or one item can never hold two types, so the result is false and IsSameSectionType
      // reports true for an empty selection.
      if (selection.Count > 1)
      {
        IDataItem obj = selection[0] as IDataItem;
        if (obj != null)
        {
          RXObject firstClass = obj.ObjectId.ObjectClass;
          // The first selected item's ObjectClass is the reference; items that are not IDataItem
          // are skipped rather than counted as a different type. If selection[0] is not an
          // IDataItem the result is false even when the rest differ.
          for (int i = 1; i < selection.Count; i++)
          {
            IDataItem objItem = selection[i] as IDataItem;
            if (objItem != null)
            {
              if (firstClass != objItem.ObjectId.ObjectClass)
              {
                bRetMe = true;
                break;
              }
            }
          }
        }
      }

      return bRetMe;
    }

    /// <summary>
    /// Check to see if the selection contains ONLY profile projection entities
    /// </summary>
    public static bool ContainsOnlyProfileProjectionEnts()
    {
      bool bRet = false;

      Editor ed = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor;
      PromptSelectionResult selRes = ed.SelectImplied();
      if (selRes.Status == PromptStatus.OK)
      {
        SelectionSet selSet = selRes.Value;
        foreach (SelectedObject selObj in selSet)
        {
          // The graphics marker is passed so the check can tell which sub-part of the entity was
          // picked. An empty implied selection gives false.
          if (ProjectionUtil.IsProfileProjectionObject(selObj.ObjectId, selObj.GraphicsSystemMarkerPtr))
          {
            bRet = true;
          }
          else
          {
            bRet = false;
            break;
          }
        }
      }

      return bRet;
    }

    /// <summary>
    /// Check to see if the selection contains ONLY section projection entities
    /// </summary>
    public static bool ContainsOnlySectionProjectionEnts()
    {
      bool bRet = false;

      Editor ed = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor;
      PromptSelectionResult selRes = ed.SelectImplied();
      if (selRes.Status == PromptStatus.OK)
      {
        SelectionSet selSet = selRes.Value;
        foreach (SelectedObject selObj in selSet)
        {
          if (ProjectionUtil.IsSectionProjectionObject(selObj.ObjectId, selObj.GraphicsSystemMarkerPtr))
          {
            bRet = true;
          }
          else
          {
            bRet = false;
            break;
          }
        }
      }

      return bRet;
    }

    private static ObjectId GetPlanProdVFGId(object obj)
    {
      ObjectId retVal = ObjectId.Null;
      ObjectId id = (obj as IDataItem).ObjectId;
      if (id != ObjectId.Null)
      {
        // A group maps to itself, and frames and match lines map to their group; anything else
        // maps to Null.
        if (IsDerivedFrom<ViewFrameGroup>(id))
        {
          retVal = id;
        }
        else
        {
          Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
          TransactionManager tm = db.TransactionManager;
          using (Transaction tr = tm.StartTransaction())
          {
            if (IsDerivedFrom<ViewFrame>(id))
            {
              ViewFrame vg = tr.GetObject(id, OpenMode.ForRead) as ViewFrame;
              if (vg != null)
              {
                retVal = vg.GroupId;
              }
            }
            else if (IsDerivedFrom<MatchLine>(id))
            {
              MatchLine ml = tr.GetObject(id, OpenMode.ForRead) as MatchLine;
              if (ml != null)
              {
                retVal = ml.GroupId;
              }
            }

            tr.Commit();
          }
        }

      }

      return retVal;
    }

    /// <summary>
    /// Checks to see if the current selected items are all within the same view frame group
    /// </summary>
    public static bool IsInSameVFG(Selection selection)
    {
      bool bRet = true;
      //check to see if there is zero or one vfg
      int numVFG = 0;
      foreach (System.ComponentModel.ICustomTypeDescriptor item in selection)
      {
        ObjectId itemId = (item as IDataItem).ObjectId;
        if (itemId != ObjectId.Null)
        {
          if (IsDerivedFrom<ViewFrameGroup>(itemId))
          {
            numVFG++;
            if (numVFG >= 2)
            {
              bRet = false;
              break;
            }
          }
        }
      }

      // Both passes run only when fewer than two view frame groups are selected; two or more
      // already set the result to false.
      if (numVFG < 2 && selection.Count > 0)
      {
        // This uses selection[0] as the reference group even when that item is not a view frame
        // group, frame or match line; then its id is Null and items that do belong to a group make
        // the check fail. An empty selection skips this pass and gives true.
        ObjectId vfgID = GetPlanProdVFGId((selection as Selection)[0]);
        foreach (System.ComponentModel.ICustomTypeDescriptor item in selection)
        {
          ObjectId vfg = GetPlanProdVFGId(item);
          if (vfg != ObjectId.Null)
          {
            if (vfg != vfgID)
            {
              bRet = false;
              break;
            }
          }
        }
      }


      return bRet;
    }

    /// <summary>
    /// Check to see how many ixs one object belongs to
    /// </summary>
    /// <param name="obj">One object to check</param>
    /// <returns>number of ixs found by this function</returns>
    public static int NumBelongsToIX(object obj)
    {
      int numIX = 0;
      // A non-IDataItem argument throws here because the cast result is used directly.
      ObjectId id = (obj as IDataItem).ObjectId;

      if (!id.IsNull)
      {
        Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
        TransactionManager tm = db.TransactionManager;
        using (Transaction tr = tm.StartTransaction())
        {
          if (IsDerivedFrom<Alignment>(id))
          {
            Alignment align = tr.GetObject(id, OpenMode.ForRead) as Alignment;
            if (align != null)
            {
              // A curb return alignment can belong to at most one intersection, while an offset
              // alignment may belong to several, so it is counted.
              if (align.AlignmentType == AlignmentType.CurbReturn)
              {
                // corridor variant IX centerline
                if (IntersectionUtil.IsIXCRAlignment(align))
                {
                  numIX = 1;
                }
              }
              else if (align.AlignmentType == AlignmentType.Offset)
              {
                // corridor targeting IX icon
                numIX = IntersectionUtil.NumOffsetBelongsToIX(align);
              }
              else
              {
                numIX = 0;
              }
            }
          }
          else if (IsDerivedFrom<Profile>(id))
          {
            Profile profile = tr.GetObject(id, OpenMode.ForRead) as Profile;
            if (profile != null)
            {
              // Profiles follow the same rule: curb return profiles count 0 or 1, and offset
              // profiles are counted.
              if (profile.ProfileType == ProfileType.CurbReturnProfile)
              {
                // corridor variant IX profile
                if (IntersectionUtil.IsIXCRProfile(profile))
                {
                  numIX = 1;
                }
              }
              else if (profile.ProfileType == ProfileType.OffsetProfile)
              {
                // corridor targeting IX icon
                numIX = IntersectionUtil.NumOffsetBelongsToIX(profile);
              }
              else
              {
                numIX = 0;
              }
            }
          }
          else if (IsDerivedFrom<Corridor>(id))
          {
            // corridor IX link
            Corridor corridor = tr.GetObject(id, OpenMode.ForRead) as Corridor;
            if (corridor != null)
            {
              // A corridor is counted by the intersections it contains.
              numIX = IntersectionUtil.NumIXsInCorridor(corridor);
            }
          }

          tr.Commit();
        }
      }

      return numIX;
    }

    /// <summary>
    /// Check to see if object belongs to one ix only
    /// </summary>
    /// <param name="obj">Object to check</param>
    /// <returns>true if object belongs to one ix only</returns>
    public static bool BelongsToOnlyOneIX(object obj)
    {
      // Objects of other kinds count 0, so this gives false for them.
      return NumBelongsToIX(obj) == 1;
    }

    /// <summary>
    /// Check to see if object belongs to more than one ix 
    /// </summary>
    /// <param name="obj">Object to check</param>
    /// <returns>true if object belongs to more than one ix</returns>
    public static bool BelongsToMoreThanOneIX(object obj)
    {
      return NumBelongsToIX(obj) > 1;
    }

    /// <summary>
    /// Check to see if given objects have common network
    /// </summary>
    /// <param name="objs">Objects to check</param>
    /// <param name="idNetwork">Network to check for</param>
    /// <returns>true if common networks are found, false if not</returns>
    private static bool HasCommonNetwork(ObjectIdCollection objs, ObjectId idNetwork)
    {
      bool retVal = true;

      // A Null network leaves the result true, so a caller passing Null gets a match;
      // FindCommonNetwork then returns Null anyway, so the overall answer is still "no common
      // network".
      if (!idNetwork.IsNull)
      {
        Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
        TransactionManager tm = db.TransactionManager;
        using (Transaction tr = tm.StartTransaction())
        {
          foreach (ObjectId id in objs)
          {
            // Objects that are not a Part, ProfileViewPart or Interference are ignored and do not
            // affect the result.
            if (IsDerivedFrom<Part>(id))
            {
              Part p = tr.GetObject(id, OpenMode.ForRead) as Part;
              if ((p == null) || (p.NetworkId == idNetwork))
              {
                continue;
              }
              else
              {
                retVal = false;
                break;
              }
            }
            else if (IsDerivedFrom <ProfileViewPart>(id))
            {
              ProfileViewPart ppView = tr.GetObject(id, OpenMode.ForRead) as ProfileViewPart;
              if (ppView == null)
              {
                continue;
              }
              else
              {
                Part p = tr.GetObject(ppView.ModelPartId, OpenMode.ForRead) as Part;
                if ((p == null) || (p.NetworkId == idNetwork))
                {
                  continue;
                }
                else
                {
                  retVal = false;
                  break;
                }
              }
            }
            else if (IsDerivedFrom<Interference>(id))
            {
              Interference ix = tr.GetObject(id, OpenMode.ForRead) as Interference;
              // An interference passes when either of its two networks matches; one that cannot be
              // opened fails the whole check, whereas an unreadable Part or ProfileViewPart is
              // skipped.
              if ((ix == null) || ((ix.Network1Id != idNetwork) && (ix.Network2Id != idNetwork)))
              {
                retVal = false;
                break;
              }
            }
          }

          tr.Commit();
        }
      }

      return retVal;
    }

    /// <summary>
    /// Find a pipe network common parts/interferece beloongs to
    /// </summary>
    /// <param name="objs">Input pipe parts/interferences</param>
    /// <returns>ObjectId of network if there is a common one, ObjectId.Null if not</returns>
    public static ObjectId FindCommonNetwork(ObjectIdCollection objs)
    {
      ObjectId retVal = ObjectId.Null;

      // Zero objects leave the result Null, which IsInSameNetwork reports as false.
      if (objs.Count == 1)
      {
        Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
        TransactionManager tm = db.TransactionManager;
        using (Transaction tr = tm.StartTransaction())
        {
          ObjectId id = objs[0];
          if (IsDerivedFrom<Part>(id))
          {
            Part p = tr.GetObject(id, OpenMode.ForRead) as Part;
            if (p != null)
            {
              retVal = p.NetworkId;
            }
          }
          else if (IsDerivedFrom<ProfileViewPart>(id))
          {
            ProfileViewPart ppView = tr.GetObject(id, OpenMode.ForRead) as ProfileViewPart;
            if (ppView != null)
            {
              Part p = tr.GetObject(ppView.ModelPartId, OpenMode.ForRead) as Part;
              if (p != null)
              {
                retVal = p.NetworkId;
              }
            }
          }
          else if (IsDerivedFrom<Interference>(id))
          {
            // For a lone interference the interference's own id is returned, not one of its
            // networks; callers only test it for Null.
            retVal = id;
          }

          tr.Commit();
        }
      }
      else if (objs.Count > 1)
      {
        Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
        TransactionManager tm = db.TransactionManager;
        using (Transaction tr = tm.StartTransaction())
        {
          ObjectId id = objs[0];
          if (IsDerivedFrom<Part>(id))
          {
            Part p = tr.GetObject(id, OpenMode.ForRead) as Part;
            // The first object is read through a cast and p.NetworkId is used without a null
            // check, unlike the single-object branch.
            if (HasCommonNetwork(objs, p.NetworkId))
            {
              retVal = p.NetworkId;
            }
          }
          else if (IsDerivedFrom<ProfileViewPart>(id))
          {
            ProfileViewPart ppView = tr.GetObject(id, OpenMode.ForRead) as ProfileViewPart;
            if (ppView != null)
            {
              Part p = tr.GetObject(ppView.ModelPartId, OpenMode.ForRead) as Part;
              if ((p != null) && HasCommonNetwork(objs, p.NetworkId))
              {
                retVal = p.NetworkId;
              }
            }
          }
          else if (IsDerivedFrom<Interference>(id))
          {
            Interference ix = tr.GetObject(id, OpenMode.ForRead) as Interference;
            if (ix != null)
            {
              // An interference touches two networks, so Network1Id is tried first and Network2Id
              // only if the first is not shared by every object.
              if (HasCommonNetwork(objs, ix.Network1Id))
              {
                retVal = ix.Network1Id;
              }
              else if (HasCommonNetwork(objs, ix.Network2Id))
              {
                retVal = ix.Network2Id;
              }
            }
          }

          tr.Commit();
        }
      }

      return retVal;
    }

    /// <summary>
    /// Find common pipe network current selection belongs to
    /// </summary>
    /// <param name="selection">Current selection</param>
    /// <returns>ObjectId of common network the selection belongs to. ObjectId.Null if no common network</returns>
    private static ObjectId FindCommonNetwork(Selection selection)
    {
      // create a list of current selection so that we don't have to recalc it
      // if the selection doesn't change
      ObjectId[] objs = new ObjectId[selection.Count];

      for (int i = 0; i < selection.Count; i++)
      {
        objs[i] = (selection[i] as IDataItem).ObjectId;
      }

      return FindCommonNetwork(new ObjectIdCollection(objs));
    }

    /// <summary>
    /// Check to see if selected parts/interferences are in the same pipe network
    /// </summary>
    /// <param name="selection">Current selection</param>
    /// <returns>true if selection is in the same pipe network or false if no common networks</returns>
    public static bool IsInSameNetwork(Selection selection)
    {
      bool retVal = true;

      // check to see if there are common networks
      if (FindCommonNetwork(selection).IsNull)
      {
        retVal = false;
      }

      return retVal;
    }

    /// <summary>
    /// Check to see if the selected items are in the same view
    /// </summary>
    /// <param name="selection">Items to check</param>
    /// <returns>true if all items are in the same view</returns>
    public static bool IsInSameView(Selection selection)
    {
      bool retVal = true;

      // find all unique views
      ObjectId viewId = ObjectId.Null;
      foreach (System.ComponentModel.ICustomTypeDescriptor item in selection)
      {
        ObjectId itemId = (item as IDataItem).ObjectId;
        if (itemId != ObjectId.Null)
        {
          // find the view the item belongs to
          ObjectId viewToCheckId = ObjectId.Null;
          // A graph, meaning a view, stands for itself; labels and label groups stand for their
          // FeatureId.
          if (IsDerivedFrom<Graph>(itemId))
          {
            // view item
            viewToCheckId = itemId;
          }
          else if (IsDerivedFrom<LabelGroup>(itemId) || IsDerivedFrom<Label>(itemId))
          {
            // label grouop
            Database db = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
            TransactionManager tm = db.TransactionManager;
            using (Transaction tr = tm.StartTransaction())
            {
              LabelBase label = tr.GetObject(itemId, OpenMode.ForRead) as LabelBase;
              if (label != null)
              {
                viewToCheckId = label.FeatureId;
              }
              else
              {
                // An object that passes the class test but cannot be opened as LabelBase ends the
                // check with false; the break leaves the transaction uncommitted.
                retVal = false;
                break;
              }

              tr.Commit();
            }
          }
  
          // Any non-null item that resolves to no view, including other object kinds, gives false.
          // An empty selection gives true.
          if (viewToCheckId == ObjectId.Null)
          {
            retVal = false;
            break;
          }
          else
          {
            if (viewId == ObjectId.Null)
            {
              viewId = viewToCheckId;
            }
            else if (viewId != viewToCheckId)
            {
              retVal = false;
              break;
            }
          }
        }
      }

      return retVal;
    }

    /// <summary>
    /// Check to see if entire selection is labels
    /// </summary>
    /// <param name="selection">Current selection</param>
    /// <returns>true if entire selection are labels, false for a mix</returns>
    public static bool ContainsOnlyLabels(Selection selection)
    {
      bool retVal = true;

      foreach (IDataItem item in selection)
      {
        ObjectId id = ObjectId.Null;

        // Reading ObjectId can throw InvalidOperationException, and that item is then treated as
        // not a label.
        try
        {
          id = item.ObjectId;
        }
        catch (System.InvalidOperationException)
        {
          retVal = false;
          break;
        }

        // A null id counts as a non-label, unlike most checks here, where null ids are skipped.
        if (id != ObjectId.Null)
        {
          if (IsDerivedFrom<Label>(id))
          {
            continue;
          }
          else if (IsDerivedFrom<LabelGroup>(id))
          {
            continue;
          }
          else
          {
            retVal = false;
            break;
          }
        }
        else
        {
          retVal = false;
          break;
        }
      }

      return retVal;
    }

    /// <summary>
    /// Check to see if the given object is a point cloud
    /// </summary>
    public static bool IsC3DPointCloud(object obj)
    {
      bool res = false;

      ObjectId id = (obj as IDataItem).ObjectId;
      // The class must be exactly the Civil point cloud class before the utility confirms it; a
      // non-IDataItem argument throws.
      if (id.ObjectClass == RXObject.GetClass(typeof(Autodesk.Civil.Land.DatabaseServices.PointCloud)) )
      {
        res = Autodesk.Civil.Land.DatabaseServices.PointCloudUtility.IsCivilPointCloud(id);
      }

      return res;
    }


  } // end class
}
