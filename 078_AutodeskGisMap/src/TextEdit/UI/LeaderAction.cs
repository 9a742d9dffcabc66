/*
 * Lets the user draw a multileader out from an MText label, then commits it to model space and
 * links it to the label. coreExecute runs the base step first, then repeatedly drags a LeaderJig:
 * each OK result fixes a vertex, a None result ends the input, and any other status abandons it.
 * On a normal end the leader is appended, its erase and modify events are mirrored onto the label
 * MText, a soft pointer to it is stored under "leader" in the label's extension dictionary, and
 * the label is hidden. Inside the jig, Sampler, Update and AddVertex share _tempPoint and
 * _lastVertex.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.Platform.Internal;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;

namespace Autodesk.Gis.Map.TextEdit.UI
{
    class LeaderAction : BaseChangeAction
    {
        public LeaderAction(ChangeContext changeContext) :
            base(changeContext, true)
        {

        }

        protected override bool coreExecute(MText mt, Dictionary<Entity, AcMapLabelInfo> createdEntities)
        {
            // Nothing is prompted unless the base step succeeds; its false result is returned as
            // is.
            bool retVal = base.coreExecute(mt, createdEntities);
            if (!retVal)
                return retVal;

            // The context value must be a string dictionary holding the keys SelectionPrompt and
            // EndPrompt, which supply the prompt and the keyword that ends input.
            var changes = _changeContext.Value as Dictionary<string, string>;
            LeaderJig jig = new LeaderJig(mt, changes["SelectionPrompt"], changes["EndPrompt"]);
            Editor ed = Util.QuadatorEditor;

            bool isMoreInput = true;
            bool isEnd = false;
            PromptResult pr;
            // Example: the user picks two points and then the drag returns None; two OK results
            // add two vertices, then the None result removes the trailing rubber-band vertex and
            // ends the loop with isEnd true. A cancel leaves both flags false.
            while (false == isEnd && (isMoreInput))
            {
                pr = ed.Drag(jig);
                isMoreInput = pr.Status == PromptStatus.OK;
                if (isMoreInput)
                {
                    jig.AddVertex();
                }
                isEnd = pr.Status == PromptStatus.None;
                if(isEnd)
                {
                    jig.RemoveLastVertex();
                }
            }

            if (isEnd)
            {
                Document doc = ed.Document;
                Database db = doc.Database;
                // The lock is held for the whole write, and both the lock and the transaction are
                // released when their using blocks end.
                using (DocumentLock oDocLock = doc.LockDocument())
                {
                    using (Transaction transaction = db.TransactionManager.StartTransaction())
                    {
                        BlockTable table = transaction.GetObject(db.BlockTableId,
                            OpenMode.ForRead)
                            as BlockTable;

                        //Open Model space
                        BlockTableRecord btRecord = transaction.GetObject
                            (table[BlockTableRecord.ModelSpace], OpenMode.ForWrite)
                            as BlockTableRecord;
                        // Appending the leader and registering it with the transaction gives it an
                        // ObjectId, which the extension dictionary entry below needs.
                        btRecord.AppendEntity(jig.JiggedEntity);
                        transaction.AddNewlyCreatedDBObject(jig.JiggedEntity, true);
                        // Erasing or unerasing the leader does the same to the label. A separate
                        // open-close transaction opens the label by id because the outer
                        // transaction has ended by the time the event fires.
                        jig.JiggedEntity.Erased += (object obj, ObjectErasedEventArgs arg) =>
                        {
                            using (Transaction transaction2 = mt.ObjectId.Database.TransactionManager.StartOpenCloseTransaction())
                            {
                                Entity entity = transaction2.GetObject(mt.ObjectId, OpenMode.ForWrite)
                                    as Entity;
                                entity.Erase(arg.Erased);
                                transaction2.Commit();
                            }
                        };
                        // Every change to the leader copies its text placement, size and contents
                        // back onto the hidden label, so the label stays in step with what the
                        // leader shows.
                        jig.JiggedEntity.Modified += (object obj, EventArgs arg) =>
                        {
                            using (Transaction transaction2 = mt.ObjectId.Database.TransactionManager.StartOpenCloseTransaction())
                            {
                                MText mText = transaction2.GetObject(mt.ObjectId, OpenMode.ForWrite)
                                    as MText;
                                MText leader = (obj as MLeader).MText;
                                mText.Location = leader.Location;
                                mText.Attachment = leader.Attachment;
                                mText.Rotation = leader.Rotation;
                                mText.TextHeight = leader.TextHeight;
                                mText.Contents = leader.Contents;
                                mText.Height = leader.Height;
                                Utils.UpdateMTextWithBoldOffSpecifier(mText);
                                transaction2.Commit();
                            }
                        };
                        // Maintain leader association with label
                        if (mt.ExtensionDictionary.IsNull)
                            mt.CreateExtensionDictionary();
                        ObjectId oId = mt.ExtensionDictionary;
                        
                        if (!oId.IsNull)
                        {
                            ObjectId leaderId = jig.JiggedEntity.ObjectId;

                            DBDictionary oDict = transaction.GetObject(oId,
                                                  OpenMode.ForWrite)
                                                  as DBDictionary;
                            // A soft pointer refers to the leader without making the dictionary
                            // its owner.
                            TypedValue oTV =
                                new TypedValue((int)DxfCode.SoftPointerId, leaderId);
                            ResultBuffer oRbuf =
                                         new ResultBuffer(oTV);

                            Xrecord oXrec = new Xrecord();
                            oXrec.Data = oRbuf;
                            //Add the xrecord we created for an association "leader" into the extensiondictionary
                            oDict.SetAt("leader", oXrec);

                            //Add this into transaction
                            transaction.AddNewlyCreatedDBObject(oXrec, true);
                        }

                        // Committed before the mapping below, so createdEntities only records a
                        // leader that is in the database.
                        transaction.Commit();

                        createdEntities[jig.JiggedEntity as MLeader] = _changeContext.LabelInfo;
                    }
                }

                // The label is hidden because the leader now displays the text.
                mt.Visible = false;
            }

            // A leader that was never appended is not owned by the database, so it is disposed
            // here.
            if (!isEnd)
                jig.JiggedEntity.Dispose();

            // True only when input ended normally and the leader was committed.
            return isEnd;
        }

        /// <summary>
        /// Drags a new MLeader whose content is the label's MText. The leader line always ends in
        /// one trailing vertex that Update moves to the cursor, while _lastVertex holds the most
        /// recent fixed vertex.
        /// </summary>
        private class LeaderJig : EntityJig
        {
            private MText _mtext;
            private int _leaderIndex, _leaderLineIndex;
            private Point3d _tempPoint, _lastVertex;
            private string _promptForSelection, _promptForEnd;
            private double _landingGap, _dogLegLength;

            /// <summary>
            /// Sizes derive from the text height: with a height of 2.5 the arrow is 2.5, the dogleg
            /// 3.0 and the landing gap 1.25. The first and last vertices both start at the label
            /// location, giving a zero-length line whose last vertex follows the cursor.
            /// </summary>
            public LeaderJig(MText mt, string promptForSelection, string promptForEnd)
                : base(new MLeader())
            {
                _mtext = mt;
                _promptForSelection = promptForSelection;
                _promptForEnd = promptForEnd;
                MLeader _leader = Entity as MLeader;

                _leader.SetDatabaseDefaults();
                // Sets the rotation to 0 on the caller's MText object itself, not on a copy,
                // before it becomes the leader content.
                mt.Rotation = 0;
                _leader.MText = mt;

                _leader.ContentType = ContentType.MTextContent;
                _leader.TextAttachmentType = TextAttachmentType.AttachmentBottomOfTop;
                _leader.TextAlignmentType = TextAlignmentType.LeftAlignment;
                _leader.EnableLanding = true;
                _leader.EnableDogleg = true;
                _leader.ArrowSize = mt.TextHeight;
                _dogLegLength = mt.TextHeight * 1.2;
                _landingGap = mt.TextHeight/2.0 ;
                _leader.DoglegLength = _dogLegLength;
                _leader.LandingGap = _landingGap;

                _leaderIndex = _leader.AddLeader();
                _leaderLineIndex = _leader.AddLeaderLine(_leaderIndex);
                _leader.AddFirstVertex(_leaderLineIndex, mt.Location);
                _leader.AddLastVertex(_leaderLineIndex, mt.Location);
                _tempPoint = mt.Location;
                _lastVertex = mt.Location;
            }

            protected override SamplerStatus Sampler(JigPrompts prompts)
            {
                JigPromptPointOptions jig = new JigPromptPointOptions();
                jig.UserInputControls =
                    (UserInputControls.Accept3dCoordinates | UserInputControls.NounValueSeparatorAllowed |
                    UserInputControls.NoNegativeResponseAccepted);
                // _lastVertex starts at the label location until the first vertex is added, so the
                // first rubber band is based there.
                jig.BasePoint = _lastVertex;
                jig.UseBasePoint = true;
                jig.Message = _promptForSelection;

                PromptPointResult pointResult = prompts.AcquirePoint(jig);

                // Typing the end keyword cancels the sampler, which ends the current drag.
                if (pointResult.Status == PromptStatus.Keyword && pointResult.StringResult == _promptForEnd)
                {
                    return SamplerStatus.Cancel;
                }

                // An unchanged point returns NoChange so the jig does not redraw; this comparison
                // runs before the status is checked.
                if (this._tempPoint == pointResult.Value)
                {
                    return SamplerStatus.NoChange;
                }
                else if (pointResult.Status == PromptStatus.OK)
                {
                    this._tempPoint = pointResult.Value;
                    return SamplerStatus.OK;
                }

                return SamplerStatus.Cancel;
            }

            /// <summary>
            /// Drops the trailing rubber-band vertex and puts the text back at the last fixed
            /// vertex.
            /// </summary>
            public void RemoveLastVertex()
            {
                MLeader leader = Entity as MLeader;

                leader.RemoveLastVertex(_leaderLineIndex);
                leader.SetLastVertex(_leaderLineIndex, _lastVertex);

                ResetLeaderProperties(leader);
                leader.TextLocation = _lastVertex;
            }
            /// <summary>
            /// Reapplied after every vertex change so the gap and dogleg keep the constructor's
            /// values; unlike the constructor, it sets center alignment and a horizontal text
            /// angle.
            /// </summary>
            private void ResetLeaderProperties(MLeader leader)
            {
                leader.LandingGap = _landingGap;
                leader.DoglegLength = _dogLegLength;
                leader.TextAttachmentDirection = TextAttachmentDirection.AttachmentHorizontal;
                leader.TextAlignmentType = TextAlignmentType.CenterAlignment;
                leader.TextAngleType = TextAngleType.HorizontalAngle;
                leader.TextAttachmentType = TextAttachmentType.AttachmentBottomOfTop;
            }

            /// <summary>
            /// Adds a vertex at the current cursor point, coinciding with the trailing one. The
            /// added vertex becomes the new trailing vertex, and the point becomes the base of the
            /// next rubber band.
            /// </summary>
            public void AddVertex()
            {
                MLeader leader = Entity as MLeader;

                leader.AddLastVertex(_leaderLineIndex, _tempPoint);
                ResetLeaderProperties(leader);
                _lastVertex = _tempPoint;
            }

            /// <summary>
            /// Moves the trailing vertex and the text to the sampled point. Any exception is
            /// written to the editor and reported as a failed update.
            /// </summary>
            protected override bool Update()
            {
                try
                {
                    MLeader leader = Entity as MLeader;
                    leader.SetLastVertex(_leaderLineIndex, _tempPoint);
                    ResetLeaderProperties(leader);
                    leader.TextLocation = _tempPoint;
                }
                catch (Exception ex)
                {
                    Util.QuadatorEditor.WriteMessage(ex.Message);
                    return false;
                }

                return true;
            }

            /// <summary>
            /// Exposes the jigged MLeader so coreExecute can append it to model space or dispose
            /// it.
            /// </summary>
            public Entity JiggedEntity
            {
                get
                {
                    return Entity;
                }
            }
        }
    }
}
