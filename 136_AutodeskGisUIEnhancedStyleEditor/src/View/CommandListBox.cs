/*
 * Lets the user reorder or merge the symbol-instance items of a list box by dragging them with the
 * left mouse button, and passes the selection to a bindable command. A press on an item, or a
 * preview-drag event from a CompoundSymbolListControl, records this list as the drag source and
 * the item as the dragged object. StartDrag then lays a translucent copy of the item on the parent
 * Canvas and captures the mouse. While the button is held, MouseMove moves that copy and shows
 * either an insert bar or a merge overlay, depending on which third of the hovered item the
 * pointer is in. On release, OnDrop uses the same thirds to move the item through MoveInstance or
 * merge it through the item's Rule. The control expects its Parent to be a Canvas, because every
 * overlay is added to it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using System.Windows.Media;
using Autodesk.Gis.UI.EnhancedStyleEditor.Command;
using System.Windows.Shapes;
using Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View
{
    /// <summary>
    /// Drag state is spread over the fields below and shared by the mouse handlers, so a drag is
    /// one sequence: press or preview drag, then moves, then release.
    /// </summary>
    class CommandListBox : ListBox
    {
        /// <summary>
        /// Set to this list on every press or preview drag; MoveInstance reorders this list's
        /// ItemsSource. OnDrop resets it to null only when the drop lands on a generated item
        /// container.
        /// </summary>
        CommandListBox dragSource = null;
        /// <summary>
        /// The item under the pointer when the drag began; it is compared with the drop target so
        /// an item is never merged into itself.
        /// </summary>
        object DragObject;
        /// <summary>
        /// True from StartDrag until OnDrop; the move and button-up handlers do nothing while it is
        /// false.
        /// </summary>
        bool bDragging = false;
        /// <summary>
        /// Last pointer position in Canvas coordinates; each move shifts the ghost by the
        /// difference, e.g. base (50,40) and pointer (53,38) move it 3 right and 2 up.
        /// </summary>
        Point basePoint;
        /// <summary>
        /// The visual pressed at drag start; it is painted into the ghost and holds mouse capture
        /// during the drag.
        /// </summary>
        FrameworkElement element;

        /// <summary>
        /// Ghost image that follows the pointer. The three rectangles are reused across drags and
        /// added to the Canvas only while a drag needs them.
        /// </summary>
        Rectangle thumb = new Rectangle();
        /// <summary>
        /// Thin bar, 2 pixels thick, marking an insert position before or after the hovered item.
        /// </summary>
        Rectangle insertThumb = new Rectangle();
        /// <summary>
        /// Translucent overlay over the whole hovered item, marking a merge.
        /// </summary>
        Rectangle mergeThumb = new Rectangle();

        /// <summary>
        /// Mouse down, up, move and preview drag are registered with handledEventsToo set to true,
        /// so they still arrive when item containers or child controls have already marked them
        /// handled. Click is registered without that flag.
        /// </summary>
        public CommandListBox() : base()
        {
            this.AddHandler(ListBoxItem.MouseLeftButtonDownEvent, new MouseButtonEventHandler(CommandListBox_MouseLeftButtonDown), true);
            this.AddHandler(ListBoxItem.MouseLeftButtonUpEvent, new MouseButtonEventHandler(CommandListBox_MouseLeftButtonUp), true);
            this.AddHandler(ListBoxItem.MouseMoveEvent, new MouseEventHandler(CommandListBox_MouseMove), true);
            this.AddHandler(CompoundSymbolListControl.PreviewDragEvent, new RoutedEventHandler(CommandListBox_PreviewDrag), true);
            this.AddHandler(CompoundSymbolListControl.ClickEvent, new RoutedEventHandler(CompoundSymbolListControl_Click));
        }

        /// <summary>
        /// Vertical makes the drop and hover logic measure the pointer along Y; any other value,
        /// including the default Horizontal, uses X.
        /// </summary>
        internal Orientation Orientation
       {
           get;
           set;
       }

        /// <summary>
        /// Executed with SelectedItem, which may be null, on selection change, on focus, and after
        /// each move.
        /// </summary>
        public ICommand SelectionChangedCommand
        {
            get { return GetValue(SelectionChangedCommandProperty) as ICommand; }
            set { SetValue(SelectionChangedCommandProperty, value); }
        }

        // Using a DependencyProperty as the backing store for SelectionChangedCommand.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty SelectionChangedCommandProperty =
            DependencyProperty.Register("SelectionChangedCommand", typeof(ICommand), typeof(CommandListBox));
        /// <summary>
        /// The command runs before the base class raises SelectionChanged.
        /// </summary>
        protected override void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            if (SelectionChangedCommand != null)
            {
                SelectionChangedCommand.Execute(this.SelectedItem);
            }
            base.OnSelectionChanged(e);
        }
        /// <summary>
        /// Regaining focus re-announces the current selection even though it has not changed.
        /// </summary>
        protected override void OnGotFocus(RoutedEventArgs e)
        {
            base.OnGotFocus(e);

            if (SelectionChangedCommand != null)
            {
                SelectionChangedCommand.Execute(this.SelectedItem);
            }
        }

        /// <summary>
        /// Start drag operation after the drag threshold was reached
        /// </summary>
      	  void StartDrag(Point dragBase, FrameworkElement dragElement)
        {
            bDragging = true;

            // Overlays live on the parent Canvas so they can be placed freely above the list.
            Canvas c = Parent as Canvas;
            basePoint = dragBase;
            element = dragElement;
            thumb.Stroke = Brushes.Black;
            thumb.StrokeThickness = 1;
            thumb.Width = element.ActualWidth;
            thumb.Height = element.ActualHeight;
            // A VisualBrush draws the pressed element live, which together with the 0.7 opacity
            // makes the semi-transparent ghost.
            thumb.Fill = new VisualBrush(element);
            // The ghost is reused, and adding an element that is already a child of the panel
            // would throw.
            if (!c.Children.Contains(thumb))
            {
                c.Children.Add(thumb);
            }
            // Places the ghost exactly over the pressed element; later moves are relative to this
            // start.
            Point location = element.TranslatePoint(new Point(0, 0), c);
            Canvas.SetLeft(thumb, location.X);
            Canvas.SetTop(thumb, location.Y);
            thumb.Opacity = 0.7;

            // The merge and insert rectangles are only styled here; MouseMove sizes and places
            // them.
            mergeThumb.Fill = Brushes.Black;
            mergeThumb.Opacity = 0.4;

            insertThumb.Fill = Brushes.Black;
            insertThumb.Stroke = Brushes.Black;
            insertThumb.StrokeThickness = 2;

            // Capture keeps the move and up events coming through this list even when the pointer
            // leaves it, so a drop outside still reaches OnDrop.
            element.CaptureMouse();
        }

        /// <summary>
        /// Drop the dragged command
        /// </summary>
        void OnDrop(MouseButtonEventArgs e)
        {
            // Capture is released first so later moves are no longer treated as part of a drag.
            bDragging = false;
            Mouse.Capture(null);

            Canvas c = Parent as Canvas;
            c.Children.Remove(thumb);
            c.Children.Remove(insertThumb);
            c.Children.Remove(mergeThumb);

            Point pos = e.GetPosition(this);
            // Null when the pointer is over the list's own background or outside any item;
            // MoveInstance then gets the same null target used for a drop after the last item.
            object dropObject = GetElementFromPoint(e.GetPosition(this));
            if (dropObject == null)
            {
                //Dropped outside of any item
                MoveInstance(DragObject, null);
                return;
            }

            // Pointer and item corner are both converted to screen coordinates, so their
            // difference is the offset inside the item.
            Point posScreen = this.PointToScreen(pos);
            // With no generated container for the item, the drop does nothing.
            ListBoxItem lbi = this.ItemContainerGenerator.ContainerFromItem(dropObject) as ListBoxItem;
            if (lbi == null)
            {
                return;
            }
            Point lbiScreen = lbi.PointToScreen(new Point(0, 0));

            // The item is split into thirds. Offset below one third moves the dragged item before
            // the target; above two thirds moves it before the next item; otherwise it merges.
            // With height 30, offset 8 is before, 25 is after, and 15 merges, as do exactly 10 and
            // 20.
            if (this.Orientation == Orientation.Vertical)
            {
                if ((posScreen.Y - lbiScreen.Y) < lbi.ActualHeight / 3)
                {
                    //The dragged instance should be moved before the drop point
                    MoveInstance(DragObject, dropObject as SymbolInstanceViewModel);
                }
                else if ((posScreen.Y - lbiScreen.Y) > lbi.ActualHeight / 3 * 2)
                {
                    //The dragged instance should be moved after the drop point
                    int index = this.Items.IndexOf(dropObject) + 1;
                    // After the last item the index equals Count, so the target is null.
                    if (index < this.Items.Count)
                    {
                        MoveInstance(DragObject, this.Items[index] as SymbolInstanceViewModel);
                    }
                    else
                    {
                        MoveInstance(DragObject, null);
                    }
                }
                else
                {
                    // Dropping an item on its own middle third does nothing.
                    if (dropObject != DragObject)
                    {
                        //The dragged instance should be merged to the drop point
                        SymbolInstanceViewModel sourceInstance = this.DragObject as SymbolInstanceViewModel;
                        if (sourceInstance != null)
                        {
                            // The source's Rule performs the merge, given both instances and this
                            // list's ItemsSource as the collection to update.
                            sourceInstance.Rule.MergeSymbolInstance(
                                sourceInstance,
                                dropObject as SymbolInstanceViewModel,
                                this.ItemsSource as ICollection<SymbolInstanceViewModel>);
                            // Requests a redraw so the merged result is shown.
                            this.InvalidateVisual();
                        }
                    }
                }
            }
            else
            {
                // Same thirds along the width for a horizontal list, e.g. width 60: offset under
                // 20 is before, over 40 is after.
                if ((posScreen.X - lbiScreen.X) < lbi.ActualWidth / 3)
                {
                    //The dragged instance should be moved before the drop point
                    MoveInstance(DragObject, dropObject as SymbolInstanceViewModel);
                }
                else if ((posScreen.X - lbiScreen.X) > lbi.ActualWidth / 3 * 2)
                {
                    //The dragged instance should be moved after the drop point
                    int index = this.Items.IndexOf(dropObject) + 1;
                    if (index < this.Items.Count)
                    {
                        MoveInstance(DragObject, this.Items[index] as SymbolInstanceViewModel);
                    }
                    else
                    {
                        MoveInstance(DragObject, null);
                    }
                }
                else
                {
                    if (dropObject != DragObject)
                    {
                        //The dragged instance should be merged to the drop point
                        SymbolInstanceViewModel sourceInstance = this.DragObject as SymbolInstanceViewModel;
                        if (sourceInstance != null)
                        {
                            sourceInstance.Rule.MergeSymbolInstance(
                                sourceInstance,
                                dropObject as SymbolInstanceViewModel,
                                this.ItemsSource as ICollection<SymbolInstanceViewModel>);
                            this.InvalidateVisual();
                        }
                    }
                }
            }

            // Marks the drag as finished for this source.
            dragSource = null;
        }


        /// <summary>
        /// Reorders the drag source's collection so that source sits relative to target as the
        /// collection's Add(source, target) defines; the callers use it to place source before
        /// target, with a null target after the last item. Identical source and target, for example
        /// a drop on the upper third of the dragged item itself, skip the reorder. Either way the
        /// dragged item is reselected.
        /// </summary>
        private void MoveInstance(object source, SymbolInstanceViewModel target)
        {
            SymbolInstanceViewModel sourceInstance = source as SymbolInstanceViewModel;
            SymbolInstanceViewModel targetInstance = target as SymbolInstanceViewModel;

            if (sourceInstance != targetInstance)
            {

                ICollection<SymbolInstanceViewModel> instances =
                    dragSource.ItemsSource as ICollection<SymbolInstanceViewModel>;

                // IsMoveNeeded decides whether the reorder happens at all; a non-ICollection
                // ItemsSource skips it.
                if (instances != null && ExtensionMethods.IsMoveNeeded(instances, sourceInstance, targetInstance))
                {
                    // Types are tested in this order and the first match wins, so a type deriving
                    // from a later one is handled by the earlier branch. Each branch removes the
                    // instance and then adds it back at its new place.
                    if (this.dragSource.ItemsSource is TextLabelCollection)
                    {
                        TextLabelCollection texts = this.dragSource.ItemsSource as TextLabelCollection;
                        texts.Remove(sourceInstance);
                        texts.Add(sourceInstance, targetInstance);
                    }
                    else if (this.dragSource.ItemsSource is SymbolLabelCollection)
                    {
                        SymbolLabelCollection symbols = this.dragSource.ItemsSource as SymbolLabelCollection;
                        symbols.Remove(sourceInstance);
                        symbols.Add(sourceInstance, targetInstance);
                    }
                    else if (this.dragSource.ItemsSource is SymbolCollection)
                    {
                        SymbolCollection symbols = this.dragSource.ItemsSource as SymbolCollection;
                        symbols.Remove(sourceInstance);
                        symbols.Add(sourceInstance, targetInstance);
                    }
                    else if (this.dragSource.ItemsSource is LabelCollection)
                    {
                        LabelCollection symbols = this.dragSource.ItemsSource as LabelCollection;
                        symbols.Remove(sourceInstance);
                        symbols.Add(sourceInstance, targetInstance);
                    }
                }
            }
            // Reselects the moved instance and calls the command when one is set.
            this.SelectedItem = source;
            if (this.SelectionChangedCommand != null)
            {
                this.SelectionChangedCommand.Execute(source);
            }
        }

        void CommandListBox_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Mouse button arguments always derive from MouseEventArgs, so the cast succeeds.
            MouseEventArgs me = e as MouseEventArgs;
            if (me == null)
            {
                return;
            }

            // Set on every press, whether or not a drag follows.
            dragSource = this;
            SymbolInstanceViewModel item = GetElementFromPoint(me.GetPosition(this)) as SymbolInstanceViewModel;
            // Only items with zero or one sub-symbol definitions start a drag here. Compound items
            // start through the preview drag handler, which has no such check.
            if (item != null && item.SubSymbolDefinitions.Count <= 1)
            {
                this.DragObject = item;

                Canvas c = Parent as Canvas;
                // StartDrag runs as soon as the button goes down; the base point is the press
                // position in Canvas coordinates.
                StartDrag(me.GetPosition(c), e.OriginalSource as FrameworkElement);
            }
        }
        void CommandListBox_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // A release outside a drag is left to normal ListBox handling.
            if (this.bDragging)
            {
                OnDrop(e);
            }
        }

        void CommandListBox_MouseMove(object sender, MouseEventArgs e)
        {
            if (this.bDragging)
            {
                Canvas c = Parent as Canvas;
                Point posCanvas = e.GetPosition(c);

                // Ghost offset: new left = old left + pointer delta since the last move, e.g. left
                // 100, base X 50, pointer X 56 gives 106.
                Canvas.SetLeft(thumb, posCanvas.X - basePoint.X + Canvas.GetLeft(thumb));
                Canvas.SetTop(thumb, posCanvas.Y - basePoint.Y + Canvas.GetTop(thumb));
                basePoint = posCanvas;


                Point pos = e.GetPosition(this);
                // Null when the pointer is not over an item of this list.
                object dropObject = GetElementFromPoint(e.GetPosition(this));
                if (dropObject == null)
                {
                    //out of the commandlistbox now. Scroll to draging item automatically
                    if (pos.Y < 0)
                    {
                        // Above the list, the item at (10,10) is the first visible one, and the
                        // one before it is scrolled into view. If the first visible index is 4,
                        // item 3 is shown. If it is index 0, or nothing is hit (IndexOf -1), no
                        // scroll happens. Below the list there is no scrolling.
                        object firstView = GetElementFromPoint(new Point(10, 10));
                        int index = this.Items.IndexOf(firstView) - 1;
                        if (index >= 0)
                        {
                            this.ScrollIntoView(this.Items[index]);
                        }
                    }
                }
                else
                {
                    Point posScreen = this.PointToScreen(pos);
                    ListBoxItem lbi = this.ItemContainerGenerator.ContainerFromItem(dropObject) as ListBoxItem;
                    if (lbi != null)
                    {
                        Point lbiScreen = lbi.PointToScreen(new Point(0, 0));
                        if (this.Orientation == System.Windows.Controls.Orientation.Vertical)
                        {
                            // Uses the same thirds as OnDrop so the indicator matches what the
                            // drop will do. Here the bar spans the item's width at its top edge.
                            if ((posScreen.Y - lbiScreen.Y) < (lbi.ActualHeight / 3))
                            {
                                //insert the dragthumb in the upper position of the item
                                if (!c.Children.Contains(insertThumb))
                                {
                                    c.Children.Add(insertThumb);
                                }
                                c.Children.Remove(mergeThumb);
                                insertThumb.Width = lbi.ActualWidth;
                                insertThumb.Height = 2;
                                Point location = c.PointFromScreen(lbiScreen);
                                Canvas.SetTop(insertThumb, location.Y);
                                Canvas.SetLeft(insertThumb, location.X);
                            }
                            else if ((posScreen.Y - lbiScreen.Y) > lbi.ActualHeight / 3 * 2)
                            {
                                //insert the dragthumb in the lower position of the item
                                if (!c.Children.Contains(insertThumb))
                                {
                                    c.Children.Add(insertThumb);
                                }
                                c.Children.Remove(mergeThumb);
                                insertThumb.Width = lbi.ActualWidth;
                                insertThumb.Height = 2;
                                Point location = c.PointFromScreen(lbiScreen);
                                // The lower bar sits at the item's bottom edge, which is also the
                                // next item's top.
                                Canvas.SetTop(insertThumb, location.Y + lbi.ActualHeight);
                                Canvas.SetLeft(insertThumb, location.X);
                            }
                            else if (dropObject != DragObject)
                            {
                                //merge the 2 instances
                                if (!c.Children.Contains(mergeThumb))
                                {
                                    c.Children.Add(mergeThumb);
                                }
                                // Only one indicator shows at a time. Over the middle third of the
                                // dragged item itself neither branch runs, so the previous
                                // indicator stays.
                                c.Children.Remove(insertThumb);
                                mergeThumb.Width = lbi.ActualWidth;
                                mergeThumb.Height = lbi.ActualHeight;
                                Point location = c.PointFromScreen(lbiScreen);
                                Canvas.SetTop(mergeThumb, location.Y);
                                Canvas.SetLeft(mergeThumb, location.X);
                            }
                        }
                        else
                        {
                            // Horizontal layout: the bar is 2 pixels wide, spans the item's
                            // height, and sits at its left edge.
                            if ((posScreen.X - lbiScreen.X) < (lbi.ActualWidth / 3))
                            {
                                //insert the dragthumb in the left position of the item
                                if (!c.Children.Contains(insertThumb))
                                {
                                    c.Children.Add(insertThumb);
                                }
                                c.Children.Remove(mergeThumb);
                                insertThumb.Height = lbi.ActualHeight;
                                insertThumb.Width = 2;
                                Point location = c.PointFromScreen(lbiScreen);
                                Canvas.SetLeft(insertThumb, location.X);
                                Canvas.SetTop(insertThumb, location.Y);
                            }
                            else if ((posScreen.X - lbiScreen.X) > (lbi.ActualWidth / 3 * 2))
                            {
                                //insert the dragthumb in the right position of the item
                                if (!c.Children.Contains(insertThumb))
                                {
                                    c.Children.Add(insertThumb);
                                }
                                c.Children.Remove(mergeThumb);
                                insertThumb.Height = lbi.ActualHeight;
                                insertThumb.Width = 2;
                                Point location = c.PointFromScreen(lbiScreen);
                                
                                // Right-edge bar, at left + width.
                                Canvas.SetLeft(insertThumb, location.X + lbi.ActualWidth);
                                Canvas.SetTop(insertThumb, location.Y);
                            }
                            else if (dropObject != DragObject)
                            {
                                //merge the 2 instances
                                if (!c.Children.Contains(mergeThumb))
                                {
                                    c.Children.Add(mergeThumb);
                                }
                                c.Children.Remove(insertThumb);
                                mergeThumb.Width = lbi.ActualWidth;
                                mergeThumb.Height = lbi.ActualHeight;
                                Point location = c.PointFromScreen(lbiScreen);
                                Canvas.SetLeft(mergeThumb, location.X);
                                Canvas.SetTop(mergeThumb, location.Y);
                            }
                        }
                    }
                }
                // Marked handled only during a drag, so ordinary moves keep their default
                // handling.
                e.Handled = true;
            }
        }


        /// <summary>
        /// Starts a drag from a CompoundSymbolListControl's preview drag event, whatever the item's
        /// number of sub-symbol definitions. Events whose arguments are not PreviewDragEventArgs
        /// are ignored.
        /// </summary>
        private void CommandListBox_PreviewDrag(object sender, RoutedEventArgs e)
        {
            PreviewDragEventArgs ee = e as PreviewDragEventArgs;
            if (ee != null)
            {
                dragSource = this;

                SymbolInstanceViewModel item = GetElementFromPoint(ee.GetPosition(this)) as SymbolInstanceViewModel;
                if (item != null)
                {
                    this.DragObject = item;

                    Canvas c = Parent as Canvas;
                    StartDrag(ee.GetPosition(c), e.OriginalSource as FrameworkElement);
                }

            }
        }

       /// <summary>
       /// Selects the item under the current pointer; over no item this sets null and clears the
       /// selection, which also runs the selection command through OnSelectionChanged.
       /// </summary>
       private void CompoundSymbolListControl_Click(object sender, RoutedEventArgs e)
        {
            //adjust the selected index since the service does not select the pointing item in listbox now
            this.SelectedItem = GetElementFromPoint(Mouse.GetPosition(this));
        }

        /// <summary>
        /// Finds the data item under a point in list coordinates. It walks up the visual tree from
        /// the hit element until it reaches an item container, then returns that container's item.
        /// It returns null on reaching the list itself, on a parent that is not a FrameworkElement,
        /// or when nothing is hit.
        /// </summary>
        private object GetElementFromPoint(Point point)
        {
            IInputElement element = this.InputHitTest(point);
            FrameworkElement elem = element as FrameworkElement;
            if (elem != null)
            {
                while (true)
                {
                    //check whether the user is dragging outside the listbox
                    if (elem == (FrameworkElement)this)
                    {
                        return null;
                    }

                    // ItemFromContainer gives DependencyProperty.UnsetValue for elements that are
                    // not item containers, so the walk continues to the parent.
                    object doubleCheck = this.ItemContainerGenerator.ItemFromContainer(elem);
                    if (doubleCheck == null)
                        return null;

                    // Despite its name, isUnsetValue is true when elem is a container, and its
                    // item is returned.
                    bool isUnsetValue = (!doubleCheck.Equals(System.Windows.DependencyProperty.UnsetValue));
                    if (isUnsetValue)
                        return doubleCheck;
                    elem = System.Windows.Media.VisualTreeHelper.GetParent(elem) as FrameworkElement;
                    if (elem == null)
                    {
                        return null;
                    }
                }
            }
            return null;
        }


    }
}
