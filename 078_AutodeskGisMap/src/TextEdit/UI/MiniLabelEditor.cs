using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.TextEdit.UI
{
    using Application = Autodesk.AutoCAD.ApplicationServices.Application;

    /// <summary>
    /// The small editor that opens over a map label (EDITFEATURELABEL): its buttons turn the
    /// labels into multiline text at the labels' places and apply one change action to each
    /// (bold, italic, underline, overline, case, move, in-place edit, leader).
    /// </summary>
    internal class MiniLabelEditor : Popup
    {
        readonly Dictionary<Entity, AcMapLabelInfo> _createdEntities = new Dictionary<Entity, AcMapLabelInfo>();

        public MiniLabelEditor()
        {
            StaysOpen = true;
            Placement = PlacementMode.MousePoint;
            var bar = new StackPanel { Orientation = Orientation.Horizontal, Background = System.Windows.SystemColors.ControlBrush };
            bar.Children.Add(toggle("B", c => new BoldAction(c)));
            bar.Children.Add(toggle("I", c => new ItalicAction(c)));
            bar.Children.Add(toggle("U", c => new UnderlineAction(c)));
            bar.Children.Add(toggle("O", c => new OverlineAction(c)));
            bar.Children.Add(button("AA", c => new UpperCaseAction(c)));
            bar.Children.Add(button("aa", c => new LowerCaseAction(c)));
            bar.Children.Add(button("Move", c => new MoveAction(new ChangeContext { LabelInfo = c.LabelInfo, Value = "Specify new location:" })));
            bar.Children.Add(button("Edit", c => new EditAction(c)));
            bar.Children.Add(button("Leader", c => new LeaderAction(new ChangeContext
            {
                LabelInfo = c.LabelInfo,
                Value = new Dictionary<string, string> { { "SelectionPrompt", "Specify leader point:" }, { "EndPrompt", "End" } }
            })));
            Child = bar;
        }

        /// <summary>The labels under the cursor that the editor changes.</summary>
        public List<AcMapLabelInfo> LabelInfos { get; set; }

        /// <summary>True while a change runs, so the clicks it takes do not close the editor.</summary>
        public bool IsExecutingCommand { get; private set; }

        /// <summary>The entities the changes made, with the label each stands for.</summary>
        internal Dictionary<Entity, AcMapLabelInfo> CreatedEntities { get { return _createdEntities; } }

        ToggleButton toggle(string content, Func<ChangeContext, IChangeAction> create)
        {
            var b = new ToggleButton { Content = content, MinWidth = 24 };
            b.Click += (s, e) => Apply(info => create(new ChangeContext { LabelInfo = info, Value = b.IsChecked == true }));
            return b;
        }

        Button button(string content, Func<ChangeContext, IChangeAction> create)
        {
            var b = new Button { Content = content, MinWidth = 24 };
            b.Click += (s, e) => Apply(info => create(new ChangeContext { LabelInfo = info }));
            return b;
        }

        /// <summary>
        /// Each label becomes a multiline text at its place ("{format;text}", the form the change
        /// actions read); the action is applied and the text kept when it succeeds.
        /// </summary>
        internal void Apply(Func<AcMapLabelInfo, IChangeAction> createAction)
        {
            if (LabelInfos == null)
                return;
            var doc = Application.DocumentManager.MdiActiveDocument;
            IsExecutingCommand = true;
            try
            {
                foreach (var info in LabelInfos)
                {
                    IChangeAction action = createAction(info);
                    using (doc.LockDocument())
                    using (var trans = doc.Database.TransactionManager.StartTransaction())
                    {
                        var model = (BlockTableRecord)trans.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(doc.Database), OpenMode.ForWrite);
                        var mt = new MText
                        {
                            Location = new Point3d(info.GetX(), info.GetY(), 0),
                            Rotation = info.GetRotation(),
                            TextHeight = info.GetTextHeight(),
                            Contents = BaseChangeAction.FormatStart + BaseChangeAction.FontFormat + "Arial" + BaseChangeAction.BoldOff
                                       + BaseChangeAction.ContentSeparator + info.GetText() + BaseChangeAction.FormatEnd
                        };
                        model.AppendEntity(mt);
                        trans.AddNewlyCreatedDBObject(mt, true);
                        if (action.Execute(mt, _createdEntities))
                        {
                            _createdEntities[mt] = info;
                            trans.Commit();
                        }
                        else
                            trans.Abort();
                    }
                }
            }
            finally
            {
                IsExecutingCommand = false;
            }
        }
    }
}
