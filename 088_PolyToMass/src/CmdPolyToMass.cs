/*
 * Provides a Civil 3D command that turns selected lightweight polylines into extruded mass
 * elements that stand on a chosen Civil 3D surface. P2M connects to Civil 3D through COM interop
 * and then asks, in order, for a surface, a mass element style and a polyline selection, stopping
 * if any of these steps yields nothing. All polylines are then converted inside one transaction.
 * Each outline becomes an extrusion profile whose base is the lowest surface elevation sampled
 * along the polyline's edges, and whose height is the polyline's elevation minus that base.
 * Polylines that cannot be sampled, or that lie at or below the surface, are skipped with a
 * message box.
 */
using System;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AECC.Interop.UiLand;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.Aec.DatabaseServices;
using Autodesk.Aec.Geometry;
using Autodesk.AutoCAD.EditorInput;
using Microsoft.VisualBasic;
using Autodesk.AutoCAD.Geometry;
using AeccSurface = Autodesk.AECC.Interop.Land.AeccSurface;
using OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode;

namespace PolyToMass
{
    public class CmdPolyToMass
    {
        // Constructor
        public CmdPolyToMass()
        {
        }

        [CommandMethod("Civil3dFranceUtils", "P2M", CommandFlags.UsePickSet)]
        public void P2M()
        {
            AeccApplication app;
            Database db;
            AeccDocument docLand;
            Editor ed;

            try
            {
                // In a Civil3D environment, we have to retrieve the pointer to this AutoCAD process
                // and assign it to the Civil 3D application object
                Autodesk.AutoCAD.Interop.IQuadatorApplication pQuadator = (IQuadatorApplication)Application.QuadatorApplication;

                app = new Autodesk.AECC.Interop.UiLand.AeccApplicationClass();
                app.Init(pQuadator);

                // Get an object pointer to the active Civil 3D document
                docLand = (AeccDocument)app.ActiveDocument;
            }
            catch (System.Exception e)
            {
                // A failed connection ends the command before any prompt is shown.
                Interaction.MsgBox("Erreur de connexion avec Civil3D!\r\n" + e.Message, Constants.vbOKOnly, null);
                return;
            }

            // The database and editor come from the active MDI document, while the COM docLand is
            // used only to look up the surface.
            db = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
            ed = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor;

            try
            {
                // Get existing surface to project to:
                AeccSurface surf = SelectSingleSurface(ed, docLand);
                if (surf is null)
                    return;

                // Get mass element style to use:
                ObjectId idStyle = SelectMassElemStyle(ed, db);
                if (idStyle.IsNull)
                    return;

                // Select polylines to extrude into Massee Elements:
                PromptSelectionResult sset = SelectPolylines(ed, db);
                // The non-short-circuit | evaluates both operands, but neither of them
                // dereferences Value, so a null Value is still caught here.
                if ((sset.Status != PromptStatus.OK) | (sset.Value is null))
                    return;
                else if (sset.Value.Count == 0)
                {
                    return;
                }

                // Create MassElements for each selected polyline:
                ConvertPolylinesToMassElement(ed, db, sset, idStyle, surf);
            }
            catch (System.Exception e)
            {
                // An exception during conversion leaves that transaction disposed without a
                // commit, so no mass element from this run is kept.
                Interaction.MsgBox("Generic Exception: " + e.Message, Constants.vbOKOnly, null);
            }
        }

        /// <summary>
        /// Re-prompts after each pick that is not a surface, and returns null as soon as a prompt
        /// ends with any status other than OK.
        /// </summary>
        private AeccSurface SelectSingleSurface(Editor ed, AeccDocument docLand)
        {
            // Keep asking until a surface is selected:
            bool laSurfaceExiste = false;
            AeccSurface surf = null;
            while (laSurfaceExiste == false)
            {
                var pSurf = new PromptEntityOptions("\nSelectionner la surface sur laquelle projeter");
                PromptEntityResult pSurfRes;
                pSurfRes = ed.GetEntity(pSurf);
                if (pSurfRes.Status == PromptStatus.OK)
                {
                    try
                    {
                        // OldIdPtr is passed as a long because docLand resolves objects from their
                        // raw pointer value rather than from an ObjectId.
                        surf = (AeccSurface)docLand.ObjectIdToObject((long)pSurfRes.ObjectId.OldIdPtr);

                        laSurfaceExiste = true;
                    }
                    catch (System.Exception e)
                    {
                        // An error will be thrown if the objectid isn't a surface
                        Interaction.MsgBox("L'objet sélectionné n'est pas un MNT Civil, veuillez recommencer!", Constants.vbOKOnly, null);
                    }
                }
                else
                {
                    return null;
                }
            }

            // Reached only once laSurfaceExiste is true, so surf is not null here.
            ed.WriteMessage("\r\nSurface sélectionnée = " + surf.Name);
            return surf;
        }

        /// <summary>
        /// Lists every style name, then asks for one, defaulting to "Standard". It returns
        /// ObjectId.Null on a cancelled prompt or an unknown name, and P2M stops on IsNull.
        /// </summary>
        private ObjectId SelectMassElemStyle(Editor ed, Database db)
        {
            // Get list of styles to display on command line:
            Transaction tr = db.TransactionManager.StartTransaction();
            using (tr)
            {
                string strStyleList = "Styles de Masse Elémentaire disponibles:";
                DictionaryMassElementStyle styDict = new DictionaryMassElementStyle(db);
                foreach (ObjectId idRec in styDict.Records)
                {
                    var sty = (MassElementStyle)tr.GetObject(idRec, OpenMode.ForRead);
                    strStyleList = strStyleList + "\r\n  " + sty.Name;
                }

                ed.WriteMessage("\r\n" + strStyleList);

                // Get user input for style
                PromptStringOptions pBoxName = new PromptStringOptions("\r\nEntrer le nom du style de Masse Elémentaire (ou copie depuis la liste):");
                pBoxName.AllowSpaces = true;
                pBoxName.DefaultValue = "Standard";
                pBoxName.UseDefaultValue = true;
                PromptResult pResBoxName = ed.GetString(pBoxName);
                ObjectId idStyle;
                string strStyleSel = "";
                if ((PromptStatus)pResBoxName.Status == PromptStatus.OK)
                {
                    strStyleSel = pResBoxName.StringResult;
                    // The typed text must match an existing record name. Otherwise a message is
                    // shown and the command ends.
                    if (styDict.Has(strStyleSel, tr) == false)
                    {
                        Interaction.MsgBox("Le style n'existe pas, erreur", Constants.vbOKOnly, null);
                        return ObjectId.Null;
                    }
                    else
                    {
                        idStyle = styDict.GetAt(strStyleSel);
                        // Committing only on success is harmless, because the transaction only
                        // reads. Other exits dispose it uncommitted.
                        tr.Commit();
                    }
                }
                else
                {
                    return ObjectId.Null;
                }

                // idStyle is assigned on the only path that reaches this line.
                ed.WriteMessage("\r\nStyle Sélectionné/Id = " + strStyleSel + "/" + idStyle.ToString());
                return idStyle;
            }
        }

        private PromptSelectionResult SelectPolylines(Editor ed, Database db)
        {
            // First select all polylines to extrude:

            // --> Looking for polylines
            // Choisir la polyline à extruder
            PromptSelectionOptions pBoxOptions = new PromptSelectionOptions();
            pBoxOptions.MessageForAdding = "\nSelectionner la Polyline à extruder or Echap pour annuler";

            PromptSelectionResult sset;
            TypedValue[] acTypValAr = new TypedValue[1];
            // Filtering on DxfCode.Start "LWPOLYLINE" keeps only lightweight polylines, which lets
            // ConvertPolylinesToMassElement cast each selected id to Polyline.
            acTypValAr.SetValue(new TypedValue((int)DxfCode.Start, "LWPOLYLINE"), 0);
            var acSelFtr = new SelectionFilter(acTypValAr);
            sset = ed.GetSelection(pBoxOptions, acSelFtr);

            return sset;
        }

        /// <summary>
        /// One transaction covers the whole selection and is committed once at the end. Rejected
        /// polylines add nothing, while accepted ones are appended to model space inside it.
        /// </summary>
        private void ConvertPolylinesToMassElement(Editor ed, Database db, PromptSelectionResult sset, ObjectId idStyle, AeccSurface surf)
        {
            // Iterate over the selected polylines and create matching mass elements:
            Transaction tr = db.TransactionManager.StartTransaction();
            using (tr)
            {
                ObjectId[] idColl = sset.Value.GetObjectIds();
                for (int i = 0, loopTo = idColl.Length - 1; i <= loopTo; i++)
                {
                    var polyObj = (Autodesk.AutoCAD.DatabaseServices.Polyline)tr.GetObject(idColl[i], OpenMode.ForRead);
                    // The returned element is not needed here, because an accepted one has already
                    // been added to model space through tr.
                    var me = CreateMassElementFromPoyline(tr, ed, db, polyObj, idStyle, surf);
                }

                tr.Commit();
            }
        }

        private MassElement CreateMassElementFromPoyline(Transaction tr, Editor ed, Database db, Polyline poly, ObjectId idStyle, AeccSurface surf)
        {
            // Create new mass element:
            Profile profElem;
            // The profile is built in the polyline's own ECS, so its extent is measured in that 2D
            // frame.
            profElem = Profile.CreateFromEntity(poly, poly.Ecs);
            MassElement me;
            me = MassElement.Create(ShapeType.Extrusion, profElem);

            me.SetDatabaseDefaults(db);
            me.StyleId = idStyle;
            double zMinSurf = 0.0d; // Keep surface min-z coordinate as new elev

            // There cannot be a height if no surf elev is found
            if (GetElevSurf(ref poly, ref surf, ref zMinSurf, ed) == false)
            {
                Interaction.MsgBox("Erreur de projection sur la MNT! Masse élémentaire non crée", Constants.vbOKOnly, null);
                // Neither the element nor the profile was added to the database, so both are
                // disposed here to release them.
                me.Dispose();
                profElem.Dispose();
                me = null;
                return null;
            }

            // For example, a polyline at elevation 105.0 over a surface minimum of 98.5 gives a
            // height of 6.5, while one at 98.0 gives -0.5 and is rejected below.
            double hMassElem = (double)(poly.Elevation - zMinSurf);
            if (hMassElem <= 0.0d)
            {
                // If drawn polyline is under the surface, then the Mass Ele height is zero or negative:
                Interaction.MsgBox("Polyligne sous le MNT! Masse élémentaire non crée", Constants.vbOKOnly, null);
                me.Dispose();
                profElem.Dispose();
                me = null;
                return null;
            }
            else
            {
                // Good, resulting mas element is above surface:
                me.Height = hMassElem;
            }

            // Now move new mass element to correct Z:
            Point2d ptMin = default(Point2d);
            Point2d ptMax = default(Point2d);
            // Extent returns the 2D bounding box of the profile, which sets the X and Y of the
            // move.
            profElem.Extent(ref ptMin, ref ptMax);
            // The move goes to the box centre at the surface minimum. An extent from (10,20) to
            // (30,40) with zMinSurf 98.5 gives a displacement of (20,30,98.5).
            var vecMov = new Vector3d((ptMin.X + ptMax.X) / 2.0d, (ptMin.Y + ptMax.Y) / 2.0d, zMinSurf);
            var mDel = Matrix3d.Displacement(vecMov);
            me.TransformBy(mDel);

            // Create the mass element
            var bt = (BlockTable)db.TransactionManager.GetObject(db.BlockTableId, OpenMode.ForRead);
            var btr = (BlockTableRecord)db.TransactionManager.GetObject(bt[BlockTableRecord.ModelSpace], OpenMode.ForWrite);
            btr.AppendEntity(me);
            // Registering the new entity with tr after appending it lets the caller's commit keep
            // it, while an abort discards it.
            tr.AddNewlyCreatedDBObject(me, true);
            return me;
        }

        /// <summary>
        /// Walks every edge of the polyline and samples the surface along each one. It keeps the
        /// lowest sampled z in elevSurf and returns true only when at least one sample was found
        /// and no exception occurred.
        /// </summary>
        private bool GetElevSurf(ref Polyline poly, ref AeccSurface surf, ref double elevSurf, Editor ed)
        {
            bool bSectorielOk = false;
            // Starting at MaxValue makes any real sample lower, so the first sample found always
            // sets elevSurf.
            elevSurf = double.MaxValue;
            try
            {
                for (int i = 0, loopTo = poly.NumberOfVertices - 1; i <= loopTo; i++)
                {
                    // Get segment end points of polyline and elevations along the segment:
                    Point2d ptStart, ptEnd;
                    ptStart = poly.GetPoint2dAt(i);
                    // The last vertex pairs with the first, so the closing edge is sampled whether
                    // or not the polyline is flagged closed.
                    if (i == poly.NumberOfVertices - 1)
                        ptEnd = poly.GetPoint2dAt(0);
                    else
                        ptEnd = poly.GetPoint2dAt(i + 1);

                    // Get elevations:
                    var aElev = (double[])surf.SampleElevations(ptStart.X, ptStart.Y, ptEnd.X, ptEnd.Y);
                    int iCountElev;
                    // The samples come back as a flat array of x, y, z triples. For example, 9
                    // values give 3 points.
                    iCountElev = (int)Math.Round(aElev.Length / 3d);

                    // Msg
                    ed.WriteMessage("\r\n  Surf.Elevs for poly seg." + (i + 1).ToString() + ": ");
                    for (int j = 1, loopTo1 = iCountElev; j <= loopTo1; j++)
                    {
                        // The expression j * 3 - 1 selects the z of the jth triple, so j=1 reads
                        // index 2 and j=2 reads index 5.
                        double elev = aElev[j * 3 - 1];
                        if (j > 1)
                        {
                            ed.WriteMessage(", ");
                        }

                        ed.WriteMessage(elev.ToString("F2"));
                        if (elev < elevSurf)
                        {
                            bSectorielOk = true;
                            elevSurf = elev;
                        }
                    }
                }

                if (bSectorielOk)
                {
                    ed.WriteMessage("\r\n  ZMin Surface = " + elevSurf.ToString("F2"));
                }
            }
            catch (System.Exception e)
            {
                // Any exception discards the minimum gathered from earlier edges, and the caller
                // then rejects the polyline.
                return false;
            }

            return bSectorielOk;
        }
    }
}
