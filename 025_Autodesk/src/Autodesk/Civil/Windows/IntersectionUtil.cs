/*
 * Answers whether an alignment, profile or corridor is tied to an intersection, and which
 * intersection that is. The four IsDynamic checks read only the object's own properties. Every
 * other method takes the intersection ids from CivilApplication.ActiveDocument and opens each one
 * read-only in a transaction on the active MDI document's database. It then compares the given id
 * against the intersection's corridor, its regions' curb return alignment or profile, or its
 * roads' left and right offsets. AlignmentIXId and ProfileIXId pick one of these searches by type.
 * Nothing is cached, so each call rescans all intersections.
 */
using AcCoreMgd = Autodesk.AutoCAD.ApplicationServices;
using AcDbMgd = Autodesk.AutoCAD.DatabaseServices;
using AcGeMgd = Autodesk.AutoCAD.Geometry;
using AcGiMgd = Autodesk.AutoCAD.GraphicsInterface;
using AcMgd = Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Civil.Land;
using Autodesk.Civil.Land.DatabaseServices;
using Autodesk.Civil.Roadway.DatabaseServices;
using Autodesk.Civil.ApplicationServices;
using Autodesk.Civil.DatabaseServices;

namespace Autodesk.Civil.Windows
{
    /// <summary>
    /// Has no fields, and every member is static, so callers use it without creating an instance.
    /// </summary>
    public class IntersectionUtil
    {
        #region Dynamic Curb Return Alignment
        /// <summary>
        /// Returns true for any alignment of type CurbReturn and false for null; unlike the offset
        /// check below, the update mode is not read.
        /// </summary>
        public static bool IsDynamicCurbReturnAlignment(Alignment align)
        {
            bool isDynamicCurbReturn = false;
            if (align != null && align.AlignmentType == AlignmentType.CurbReturn)
            {
                isDynamicCurbReturn = true;
            }

            return isDynamicCurbReturn;
        }

        #endregion

        #region Dynamic Offset Alignment
        /// <summary>
        /// True only for a non-null alignment of type Offset whose OffsetAlignmentInfo update mode
        /// is Dynamic; a static offset alignment gives false.
        /// </summary>
        public static bool IsDynamicOffsetAlignment(Alignment align)
        {
            bool isDynamicOffset = false;

            if (align != null)
            {
                // The type test comes first, so OffsetAlignmentInfo is read only for offset
                // alignments.
                if ( align.AlignmentType == AlignmentType.Offset && align.OffsetAlignmentInfo.UpdateMode == AlignmentUpdateModeType.Dynamic)
                {
                    isDynamicOffset = true;
                }
            }
            return isDynamicOffset;
        }
        #endregion

        #region Dynamic Curb Return Profile
        /// <summary>
        /// Both the Dynamic update mode and the CurbReturnProfile type must hold; null gives false.
        /// </summary>
        public static bool IsDynamicCurbReturnProfile(Profile prof)
        {
            bool isDynamicCurbReturn = false;
            if (prof != null)
            {
                if (prof.UpdateMode == ProfileUpdateType.Dynamic && prof.ProfileType == ProfileType.CurbReturnProfile)
                {
                    isDynamicCurbReturn = true;
                }
            }

            return isDynamicCurbReturn;
        }

        #endregion

        #region Dynamic Offset Profile
        /// <summary>
        /// Same test as the curb return profile check, but requiring the DynamicOffsetProfile type.
        /// </summary>
        public static bool IsDynamicOffsetProfile(Profile prof)
        {
            bool isDynamicOffset = false;

            if (prof != null)
            {
                if (prof.UpdateMode == ProfileUpdateType.Dynamic && prof.ProfileType == ProfileType.DynamicOffsetProfile)
                {
                    isDynamicOffset = true;
                }
            }
            return isDynamicOffset;
        }
        #endregion

        #region Corridor
        /// <summary>
        /// Returns true as soon as one intersection in the active document uses this corridor;
        /// null, or a document with no intersections, gives false.
        /// </summary>
        public static bool IsIXCorridor(Corridor corridor)
        {
            bool bIsIntCorridor = false;

            if ( corridor != null)
            {
                // get all intersections in the document and then check if corridorId is an intersectin corridor id
                AcDbMgd.ObjectIdCollection colIX = CivilApplication.ActiveDocument.GetIntersectionIds();
                
                foreach (AcDbMgd.ObjectId id in colIX)
                {
                    // The database and transaction are obtained anew for each intersection, so
                    // every object is opened in its own short transaction.
                    AcDbMgd.Database db = AcMgd.Application.DocumentManager.MdiActiveDocument.Database;
                    AcDbMgd.Transaction trans = db.TransactionManager.StartTransaction();
                    try
                    {
                        // The as-cast yields null for an id that is not an Intersection, and such
                        // ids are skipped.
                        Intersection ix = trans.GetObject(id, AcDbMgd.OpenMode.ForRead) as Intersection;
                        if (ix != null)
                        {
                            AcDbMgd.ObjectId idIXCorridor = ix.CorridorId;
                            if (idIXCorridor == corridor.ObjectId)
                            {
                                bIsIntCorridor = true;
                                // Leaving the loop here skips the Commit call; the finally block
                                // still disposes the transaction.
                                break;
                            }
                        }
                        trans.Commit();
                    }
                    finally
                    {
                        // Dispose runs on every path, including the early break and any exception
                        // thrown by GetObject.
                        if (trans != null) trans.Dispose();
                    }
                }
            }

            return bIsIntCorridor;
        }
        #endregion

        #region Offset
        /// <summary>
        /// Unlike the corridor check, one transaction covers the scan of every intersection. align
        /// is not null-checked, so it must be non-null whenever any intersection has a region.
        /// </summary>
        public static bool IsIXCRAlignment(Alignment align)
        {
            bool bIsIntRegionAlignment = false;

            // get all intersections in the document and then check if align is an intersectin region alignment
            AcDbMgd.ObjectIdCollection colIX = CivilApplication.ActiveDocument.GetIntersectionIds();
            AcDbMgd.Database db = AcMgd.Application.DocumentManager.MdiActiveDocument.Database;
            // The using block disposes the single transaction even if GetObject throws.
            using (AcDbMgd.Transaction trans = db.TransactionManager.StartTransaction())
            {
                foreach (AcDbMgd.ObjectId id in colIX)
                {
                    // Every intersection is opened in the one transaction started above, so all
                    // stay open until the using block ends.
                    Intersection ix = trans.GetObject(id, AcDbMgd.OpenMode.ForRead) as Intersection;
                    if (ix != null)
                    {
                        IntersectionRegionCollection colIXReg = ix.IntersectionRegions;
                        foreach(IntersectionRegion reg in colIXReg)
                        {
                            if ( reg.CurbReturnAlignmentId == align.Id )
                            {
                                bIsIntRegionAlignment = true;
                                // This break leaves only the region loop; the flag test after it
                                // stops the intersection loop.
                                break;
                            }
                        }
                    }
                    // Needed because the inner break above cannot leave the outer foreach.
                    if (bIsIntRegionAlignment == true)
                        break;
                }
                // Commit runs after both loops end, whether or not a match was found.
                trans.Commit();
            }

            return bIsIntRegionAlignment;
        }
        #endregion

        #region Profile
        /// <summary>
        /// Mirrors the alignment check, matching CurbReturnProfileId against prof.Id; prof must be
        /// non-null whenever any intersection has a region.
        /// </summary>
        public static bool IsIXCRProfile(Profile prof)
        {
            bool bIsIntRegionProfile = false;

            // get all intersections in the document and then check if prof is an intersectin region profile
            AcDbMgd.ObjectIdCollection colIX = CivilApplication.ActiveDocument.GetIntersectionIds();
            AcDbMgd.Database db = AcMgd.Application.DocumentManager.MdiActiveDocument.Database;
            using (AcDbMgd.Transaction trans = db.TransactionManager.StartTransaction())
            {
                foreach (AcDbMgd.ObjectId id in colIX)
                {
                    Intersection ix = trans.GetObject(id, AcDbMgd.OpenMode.ForRead) as Intersection;
                    if (ix != null)
                    {
                        IntersectionRegionCollection colIXReg = ix.IntersectionRegions;
                        foreach (IntersectionRegion reg in colIXReg)
                        {
                            if (reg.CurbReturnProfileId == prof.Id)
                            {
                                bIsIntRegionProfile = true;
                                break;
                            }
                        }
                    }
                    if (bIsIntRegionProfile == true)
                        break;
                }
                trans.Commit();
            }

            return bIsIntRegionProfile;
        }
        #endregion

        #region Num Offset Alignment
        // count the intersection roads that use the alignment as an offset alignment
        public static int NumOffsetBelongsToIX(Alignment align)
        {
            // Counts matching roads, not intersections, and never stops early. For example, one
            // road in the first intersection with align as its left offset and one in the second
            // with align as its right offset give 2. A road whose left and right offsets both
            // equal align adds only 1, because of the || test.
            int iNumOfOffset = 0;

            // get all intersections in the document and then check if align is an intersection road offset alignment
            AcDbMgd.ObjectIdCollection colIX = CivilApplication.ActiveDocument.GetIntersectionIds();
            foreach (AcDbMgd.ObjectId id in colIX)
            {
                // align is dereferenced only inside the loop, so a null align returns 0 when the
                // document has no intersections.
                AcDbMgd.ObjectId idOffsetAlign = align.ObjectId;
                AcDbMgd.Database db = AcMgd.Application.DocumentManager.MdiActiveDocument.Database;
                AcDbMgd.Transaction trans = db.TransactionManager.StartTransaction();
                try
                {
                    Intersection ix = trans.GetObject(id, AcDbMgd.OpenMode.ForRead) as Intersection;
                    if (ix != null)
                    {
                        IntersectionRoadCollection colIXRoads = ix.IntersectionRoads;
                        foreach (IntersectionRoad road in colIXRoads)
                        {
                            if (road.OffsetLeftAlignmentId == idOffsetAlign || road.OffsetRightAlignmentId == idOffsetAlign)
                            {
                                iNumOfOffset = iNumOfOffset + 1;
                            }
                        }
                    }
                    // Commit is reached for every intersection, since this method has no break.
                    trans.Commit();
                }
                finally
                {
                    if (trans != null) trans.Dispose();
                }
            }
            return iNumOfOffset;
        }

        // give the ix id to which the alignment belongs to
        public static int NumOffsetBelongsToIX(Alignment align, out AcDbMgd.ObjectId idIx)
        {
            // idIx starts as ObjectId.Null and stays so when the count is 0.
            idIx = AcDbMgd.ObjectId.Null;
            int iNumOfOffset = 0;

            // get all intersections in the document and then check if align is an intersection road offset alignment
            AcDbMgd.ObjectIdCollection colIX = CivilApplication.ActiveDocument.GetIntersectionIds();
            // Same scan as the overload above; only the out id is extra, and it does not change
            // the count.
            foreach (AcDbMgd.ObjectId id in colIX)
            {
                AcDbMgd.ObjectId idOffsetAlign = align.ObjectId;
                AcDbMgd.Database db = AcMgd.Application.DocumentManager.MdiActiveDocument.Database;
                AcDbMgd.Transaction trans = db.TransactionManager.StartTransaction();
                try
                {
                    Intersection ix = trans.GetObject(id, AcDbMgd.OpenMode.ForRead) as Intersection;
                    if (ix != null)
                    {
                        IntersectionRoadCollection colIXRoads = ix.IntersectionRoads;
                        foreach (IntersectionRoad road in colIXRoads)
                        {
                            if (road.OffsetLeftAlignmentId == idOffsetAlign || road.OffsetRightAlignmentId == idOffsetAlign)
                            {
                                // Each match overwrites idIx, so after the full scan it holds the
                                // last intersection that matched: matches in intersections A and
                                // then B return 2 with idIx set to B.
                                idIx = id;
                                iNumOfOffset = iNumOfOffset + 1;
                            }
                        }
                    }
                    trans.Commit();
                }
                finally
                {
                    if (trans != null) trans.Dispose();
                }
            }
            return iNumOfOffset;
        }

        #endregion

        #region Num Offset Profile
        // count the intersection roads that use the profile as an offset profile
        public static int NumOffsetBelongsToIX(Profile prof)
        {
            // Same road count as the alignment version, matched against OffsetLeftProfileId and
            // OffsetRightProfileId; prof must be non-null when any intersection exists.
            int iNumOfOffset = 0;

            // get all intersections in the document and then check if prof is an intersection road offset profile
            AcDbMgd.ObjectIdCollection colIX = CivilApplication.ActiveDocument.GetIntersectionIds();
            foreach (AcDbMgd.ObjectId id in colIX)
            {
                AcDbMgd.ObjectId idOffsetProf = prof.ObjectId;
                AcDbMgd.Database db = AcMgd.Application.DocumentManager.MdiActiveDocument.Database;
                AcDbMgd.Transaction trans = db.TransactionManager.StartTransaction();
                try
                {
                    Intersection ix = trans.GetObject(id, AcDbMgd.OpenMode.ForRead) as Intersection;
                    if (ix != null)
                    {
                        IntersectionRoadCollection colIXRoads = ix.IntersectionRoads;
                        foreach (IntersectionRoad road in colIXRoads)
                        {
                            // A road with prof as both its left and right offset profile is
                            // counted once.
                            if (road.OffsetLeftProfileId == idOffsetProf || road.OffsetRightProfileId == idOffsetProf)
                            {
                                iNumOfOffset = iNumOfOffset + 1;
                            }
                        }
                    }
                    trans.Commit();
                }
                finally
                {
                    if (trans != null) trans.Dispose();
                }
            }
            return iNumOfOffset;
        }

        // give the ix id to which the profile belongs to
        public static int NumOffsetBelongsToIX(Profile prof, out AcDbMgd.ObjectId idIx)
        {
            // Reset to ObjectId.Null so it is defined even when no road matches.
            idIx = AcDbMgd.ObjectId.Null;
            int iNumOfOffset = 0;

            // get all intersections in the document and then check if prof is an intersection road offset profile
            AcDbMgd.ObjectIdCollection colIX = CivilApplication.ActiveDocument.GetIntersectionIds();
            foreach (AcDbMgd.ObjectId id in colIX)
            {
                AcDbMgd.ObjectId idOffsetProf = prof.ObjectId;
                AcDbMgd.Database db = AcMgd.Application.DocumentManager.MdiActiveDocument.Database;
                AcDbMgd.Transaction trans = db.TransactionManager.StartTransaction();
                try
                {
                    Intersection ix = trans.GetObject(id, AcDbMgd.OpenMode.ForRead) as Intersection;
                    if (ix != null)
                    {
                        IntersectionRoadCollection colIXRoads = ix.IntersectionRoads;
                        foreach (IntersectionRoad road in colIXRoads)
                        {
                            if (road.OffsetLeftProfileId == idOffsetProf || road.OffsetRightProfileId == idOffsetProf)
                            {
                                // Later matches replace earlier ones, leaving the last matching
                                // intersection in idIx.
                                idIx = id;
                                iNumOfOffset = iNumOfOffset + 1;
                            }
                        }
                    }
                    trans.Commit();
                }
                finally
                {
                    if (trans != null) trans.Dispose();
                }
            }
            return iNumOfOffset;
        }

        #endregion

        #region Intersection Id From Alignment
        
        /// <summary>
        /// Returns the first intersection with a region whose curb return alignment is align, or
        /// ObjectId.Null if none; the alignment type itself is not checked.
        /// </summary>
        public static AcDbMgd.ObjectId IXIdFromCurbReturnAlignment(Alignment align)
        {
            AcDbMgd.ObjectId idIXFound = AcDbMgd.ObjectId.Null;

            // get all intersections in the document and then check if align is an intersectin region alignment
            AcDbMgd.ObjectIdCollection colIX = CivilApplication.ActiveDocument.GetIntersectionIds();
            // bFound carries the result out of the region loop, so the intersection loop can stop
            // after the transaction is committed and disposed.
            bool bFound = false;
            foreach (AcDbMgd.ObjectId id in colIX)
            {
                AcDbMgd.ObjectId idAlign = align.ObjectId;
                AcDbMgd.Database db = AcMgd.Application.DocumentManager.MdiActiveDocument.Database;
                AcDbMgd.Transaction trans = db.TransactionManager.StartTransaction();
                try
                {
                    Intersection ix = trans.GetObject(id, AcDbMgd.OpenMode.ForRead) as Intersection;
                    if (ix != null)
                    {
                        IntersectionRegionCollection colIXReg = ix.IntersectionRegions;
                        foreach (IntersectionRegion reg in colIXReg)
                        {
                            if (reg.CurbReturnAlignmentId == idAlign)
                            {
                                idIXFound = id;
                                bFound = true;
                                // Exits only the region loop; Commit and Dispose still run for
                                // this transaction before the outer break.
                                break;
                            }
                        }
                    }
                    trans.Commit();
                }
                finally
                {
                    if (trans != null) trans.Dispose();
                }
                if (bFound == true)
                    break;
            }
            // ObjectId.Null here means no intersection region uses align as its curb return
            // alignment.
            return idIXFound;
        }

        /// <summary>
        /// Picks the search by alignment type. CurbReturn goes to the first-match region search.
        /// Offset goes to the road count overload, whose count is discarded and whose out id is the
        /// last matching intersection. Any other type, or null, returns ObjectId.Null, and the
        /// update mode is not checked here.
        /// </summary>
        public static AcDbMgd.ObjectId AlignmentIXId(Alignment align)
        {
            AcDbMgd.ObjectId ixId = AcDbMgd.ObjectId.Null;
            if (align != null)
            {
                if (align.AlignmentType == AlignmentType.CurbReturn)
                {
                    ixId = IntersectionUtil.IXIdFromCurbReturnAlignment(align);
                }
                else if (align.AlignmentType == AlignmentType.Offset)
                {
                    IntersectionUtil.NumOffsetBelongsToIX(align, out ixId);
                }
            }
            return ixId;
        }
        #endregion

        #region Intersection Id From Profile
        /// <summary>
        /// Profile counterpart of IXIdFromCurbReturnAlignment, matching each region's
        /// CurbReturnProfileId and returning the first hit or ObjectId.Null.
        /// </summary>
        public static AcDbMgd.ObjectId IXIdFromCurbReturnProfile(Profile prof)
        {
            AcDbMgd.ObjectId idIXFound = AcDbMgd.ObjectId.Null;

            // get all intersections in the document and then check if prof is an intersectin region profile
            AcDbMgd.ObjectIdCollection colIX = CivilApplication.ActiveDocument.GetIntersectionIds();
            bool bFound = false;
            foreach (AcDbMgd.ObjectId id in colIX)
            {
                AcDbMgd.ObjectId idProf = prof.ObjectId;
                AcDbMgd.Database db = AcMgd.Application.DocumentManager.MdiActiveDocument.Database;
                AcDbMgd.Transaction trans = db.TransactionManager.StartTransaction();
                try
                {
                    Intersection ix = trans.GetObject(id, AcDbMgd.OpenMode.ForRead) as Intersection;
                    if (ix != null)
                    {
                        IntersectionRegionCollection colIXReg = ix.IntersectionRegions;
                        foreach (IntersectionRegion reg in colIXReg)
                        {
                            if (reg.CurbReturnProfileId == idProf)
                            {
                                idIXFound = id;
                                bFound = true;
                                break;
                            }
                        }
                    }
                    trans.Commit();
                }
                finally
                {
                    if (trans != null) trans.Dispose();
                }
                // Stops the scan only after this intersection's transaction has been committed and
                // disposed.
                if (bFound == true)
                    break;
            }
            return idIXFound;
        }

        /// <summary>
        /// Dispatches on ProfileType only. CurbReturnProfile uses the first-match region search,
        /// and DynamicOffsetProfile takes the last matching intersection from the road count
        /// overload. Every other type, or null, yields ObjectId.Null.
        /// </summary>
        public static AcDbMgd.ObjectId ProfileIXId(Profile prof)
        {
            AcDbMgd.ObjectId ixId = AcDbMgd.ObjectId.Null;
            if (prof != null)
            {
                if (prof.ProfileType == ProfileType.CurbReturnProfile)
                {
                    ixId = IntersectionUtil.IXIdFromCurbReturnProfile(prof);
                }
                else if (prof.ProfileType == ProfileType.DynamicOffsetProfile)
                {
                    IntersectionUtil.NumOffsetBelongsToIX(prof, out ixId);
                }
            }
            return ixId;
        }
        #endregion

        #region Corridor
        /// <summary>
        /// Returns the first intersection whose CorridorId equals idCorridor, or ObjectId.Null.
        /// With no IsNull test, passing ObjectId.Null matches the first intersection whose
        /// CorridorId is also null.
        /// </summary>
        public static AcDbMgd.ObjectId CorridorIXId(AcDbMgd.ObjectId idCorridor)
        {
            AcDbMgd.ObjectId idIXFound = AcDbMgd.ObjectId.Null;

            // get all intersections in the document and then check if idCorridor is an intersection corridor id
            AcDbMgd.ObjectIdCollection colIX = CivilApplication.ActiveDocument.GetIntersectionIds();
            foreach (AcDbMgd.ObjectId id in colIX)
            {
                AcDbMgd.Database db = AcMgd.Application.DocumentManager.MdiActiveDocument.Database;
                AcDbMgd.Transaction trans = db.TransactionManager.StartTransaction();
                try
                {
                    Intersection ix = trans.GetObject(id, AcDbMgd.OpenMode.ForRead) as Intersection;
                    // Non-intersection ids give null from the as-cast and fall through to Commit.
                    if (ix != null  && ix.CorridorId == idCorridor)
                    {
                        idIXFound = ix.ObjectId;
                        // As in IsIXCorridor, this break skips Commit and relies on the finally
                        // block to dispose the transaction.
                        break;
                    }
                    trans.Commit();
                }
                finally
                {
                    if (trans != null) trans.Dispose();
                }
            }
            return idIXFound;
        }

        /// <summary>
        /// Counts intersections, not roads, that reference the given corridor; null gives 0. For
        /// example, three intersections of which two have this CorridorId give 2.
        /// </summary>
        public static int NumIXsInCorridor(Corridor corridor)
        {
            // Holds the running count of matching intersections.
            int bIsIntCorridor = 0;

            if (corridor != null)
            {
                AcDbMgd.ObjectIdCollection colIX = CivilApplication.ActiveDocument.GetIntersectionIds();

                foreach (AcDbMgd.ObjectId id in colIX)
                {
                    AcDbMgd.Database db = AcMgd.Application.DocumentManager.MdiActiveDocument.Database;
                    AcDbMgd.Transaction trans = db.TransactionManager.StartTransaction();
                    try
                    {
                        Intersection ix = trans.GetObject(id, AcDbMgd.OpenMode.ForRead) as Intersection;
                        if (ix != null)
                        {
                            AcDbMgd.ObjectId idIXCorridor = ix.CorridorId;
                            // The IsNull test keeps intersections without a corridor from
                            // counting, even if corridor.ObjectId is null.
                            if (!idIXCorridor.IsNull && idIXCorridor == corridor.ObjectId)
                            {
                                bIsIntCorridor = bIsIntCorridor+1;
                            }
                        }
                        trans.Commit();
                    }
                    finally
                    {
                        if (trans != null) trans.Dispose();
                    }
                }
            }

            // Returns 0 for a null corridor or a document with no intersections.
            return bIsIntCorridor;
        }

        #endregion

    }
}
