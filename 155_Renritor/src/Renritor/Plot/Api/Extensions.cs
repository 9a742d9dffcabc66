/*
 * Extension methods that link a plot drawing object to the AutoCAD editor state and to object
 * xdata. GetUcsMatrix converts the plot base rotation from the connection's azimuth unit to
 * radians and builds a rotation about the world Z axis. IsUcsAlignedToPlot checks that matrix and
 * angle against the current UCS and view twist in model space. SetTbFeatureId writes a feature id
 * as xdata on the display-management map object, and RemoveRenritorInfo writes an xdata stack with
 * no values added. Both writers reuse an active top transaction if there is one, and start and
 * commit their own only otherwise.
 */
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Gis.Map.Platform;

namespace Renritor.Plot.Api
{
    public static class Extensions
    {
        /// <summary>
        /// For a given PLT_PLOT_DWG object, the rotation matrix is returned that will provide a rotated UCS
        /// according to the Rotation property of this object.
        /// </summary>
        /// <param name="plotDwg">A PLT_PLOT_DWG Renritor object</param>
        /// <param name="plotRotationRadianCw">Receives the plot rotation, in radians, clockwise</param>
        /// <returns>Ucs matrix</returns>
        public static Matrix3d GetUcsMatrix(this PltPlotDwg plotDwg, ref double plotRotationRadianCw)
        {
            Renritor.Plot.Data.IPlotBase plotBase = null;
            // Checked before PlotBase is read, so a null argument gives ArgumentNullException
            // instead of a NullReferenceException.
            if(null == plotDwg)
            {
                throw new ArgumentNullException("plotDwg");
            }

            plotBase = plotDwg.PlotBase;

            double plotRotationRadian = plotBase.Rotation;

            Matrix3d ucsMatrix;

            // Resetting the out value first means an unrotated plot always reports an angle of
            // zero.
            plotRotationRadianCw = 0;

            // Exact comparison: any nonzero rotation, however small, takes the rotation branch.
            if (0.0 == plotRotationRadian)
            {
                ucsMatrix = Matrix3d.Identity;
            } 
            else
            {
                Autodesk.AutoCAD.Geometry.Vector3d normal;
                Autodesk.AutoCAD.Geometry.Point3d position;
                
                // convert the plot rotation to clockwise radians
                Renritor.Data.UnitSupport.MeasuringUnit unitRadianCW = ((Renritor.Plot.Data.IPlotEntity)plotBase).Connection.Connection.GetUnit(Renritor.Data.UnitSupport.MeasuringUnitType.Azimuth);
                // If the azimuth unit were clockwise degrees, for example, 90 would come out as
                // about 1.5708.
                plotRotationRadianCw = Renritor.Data.UnitSupport.Conversion.FromUnitToUnit(plotRotationRadian, unitRadianCW, Renritor.Data.UnitSupport.MeasuringUnit.Radian);


                position = Point3d.Origin;
                normal = Vector3d.ZAxis;

                // Matrix3d.Rotation treats positive angles as counterclockwise about the normal,
                // so the clockwise angle is negated; a clockwise π/2 becomes a rotation of -π/2.
                ucsMatrix = Matrix3d.Rotation(-plotRotationRadianCw, normal, position);
            }

            return ucsMatrix;
        }

        /// <summary>
        /// Convenience overload that discards the converted angle.
        /// </summary>
        public static Matrix3d GetUcsMatrix(this PltPlotDwg plotDwg)
        {
            Matrix3d ucsMatrix;
            double dummy = 0.0;

            ucsMatrix = GetUcsMatrix(plotDwg, ref dummy);

            return ucsMatrix;
        }

        public static bool IsUcsAlignedToPlot(this PltPlotDwg plotDwg)
        {
            double plotRotationRadianCw = 0.0;
            Autodesk.AutoCAD.EditorInput.Editor editor = null;
            Document document = null;
            int retAligned = 0;
            Database database = null;
            
            if(null == plotDwg)
            {
                throw new ArgumentNullException("plotDwg");
            }

            document = plotDwg.QuadatorDocument;
            database = document.Database;

            // TileMode false means a paper space layout is active, and the result is then always
            // false.
            if(false == database.TileMode)
            {
                return false;
            }            

            // Computed outside the try block, so exceptions from the unit conversion reach the
            // caller and are not turned into false.
            Matrix3d ucsMatrix = GetUcsMatrix(plotDwg, ref plotRotationRadianCw);

            try
            {
                editor = document.Editor;

                using(ViewTableRecord currentView = editor.GetCurrentView())
                {
                    // The view twist is compared with exact floating-point equality, so both
                    // values must match bit for bit.
                    if(plotRotationRadianCw == currentView.ViewTwist && editor.CurrentUserCoordinateSystem == ucsMatrix)
                    {
                        retAligned = 1;
                    }
                    else
                    {
                        retAligned = 0;
                    }
                    return retAligned != 0;

                }
            }
            catch(Autodesk.AutoCAD.Runtime.Exception rte)
            {
                // Only AutoCAD runtime exceptions are reported and mapped to false; any other
                // exception type propagates.
                PltDebugHelper.AssertRuntimeException(rte);
                return false;
            }
        }
        
        public static void SetTbFeatureId(this AcMapMap acMapMap, Document document, long tbFeatureFid)
        {
            if(null == acMapMap)
            {
                throw new ArgumentNullException("acMapMap");
            }
            // A null id means no display-management map is attached, and the method then returns
            // without writing.
            Autodesk.AutoCAD.DatabaseServices.ObjectId dmMapObjectId = Autodesk.Gis.Map.Platform.Interop.AcMapDisplayManagementService.GetDMMapFromMap(acMapMap);

            // it is not an error, if we do not have a Display manager map working
            if(dmMapObjectId.IsNull)
            {
                return;
            }

            // The transaction manager comes from the active MDI document, not from the document
            // argument, which is used only for locking.
            Autodesk.AutoCAD.ApplicationServices.Document drawingManDocument = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            if(null == drawingManDocument)
            {
                throw new System.InvalidOperationException("SetTbFeatureId must not be called, if no AutoCAD document is currently open");
            }
                

            using(PltDocumentLocker docLock = new PltDocumentLocker(document, false))
            {
                Autodesk.AutoCAD.DatabaseServices.TransactionManager tman = drawingManDocument.TransactionManager;
                using(ClrMarshalling.TransactionHolder trans = new ClrMarshalling.TransactionHolder())
                {
                    // The holder stays empty when an outer transaction exists, so the commit below
                    // is skipped and the outer transaction decides the outcome.
                    if(null == tman.TopTransaction)
                    {
                        trans.reset(tman.StartTransaction());
                    }
                    // Opened for write because the xdata writer changes the object.
                    DBObject dmMap = tman.GetObject(dmMapObjectId, OpenMode.ForWrite);

                    PltXDataWriter xdataWrite = new PltXDataWriter(dmMap);
                    // The feature id is the only value added before the stack is written.
                    xdataWrite.AddValue("ADSK_RENRITOR_PLOT_ACMAP_FID", tbFeatureFid);
                    xdataWrite.WriteXDataStack();

                    if(null != trans.GetTransaction())
                    {
                        trans.op_MemberSelection().Commit();
                    }
                }
            }
        }

        public static bool RemoveRenritorInfo(this ObjectId objectId, Database database)
        {
            if(null == database)
            {
                throw new ArgumentNullException("database");
            }

            if(objectId.IsNull)
            {
                throw new ArgumentException("Parameter must not be an empty object ID", "objectId");
            }

            bool erased;


            Autodesk.AutoCAD.DatabaseServices.TransactionManager tman = database.TransactionManager;
            using(ClrMarshalling.TransactionHolder trans = new ClrMarshalling.TransactionHolder())
            {
                if(null == tman.TopTransaction)
                {
                    trans.reset(tman.StartTransaction());
                }
                // Passing true for openErased lets erased objects open, so the IsErased check
                // below is reached instead of GetObject failing. Passing true for
                // forceOpenOnLockedLayer lets objects on locked layers open as well.
                DBObject dbo = tman.GetObject(objectId, OpenMode.ForWrite, true, true);
                
                // The object may already be erased; in that case it is left untouched
                erased = dbo.IsErased;
                if(false == erased)
                {
                    PltXDataWriter drawWriter = new PltXDataWriter(dbo);
                    drawWriter.WriteXDataStack();
                }
                if(null != trans.GetTransaction())
                {
                    trans.op_MemberSelection().Commit();
                }
                // Returns true when the xdata stack was written, and false when the object was
                // already erased.
                return false == erased ? true : false;
            }
        }

        /// <summary>
        /// Locks the document for the duration of the call, then delegates to the Database
        /// overload; the lock is released after that call returns.
        /// </summary>
        public static bool RemoveRenritorInfo(this ObjectId objectId, Document document)
        {
            if(null == document)
            {
                throw new ArgumentNullException("document");
            }

            if(objectId.IsNull)
            {
                throw new ArgumentException("Parameter must not be an empty object ID", "objectId");
            }

            using(PltDocumentLocker docLock = new PltDocumentLocker(document, false))
            {
                return objectId.RemoveRenritorInfo(document.Database);
            }
        }
    }
}
