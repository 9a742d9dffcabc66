/*
 * Lets a user drag to resize a content control from its bottom-right corner while its top-left
 * corner stays put. A ResizeControlGrid in the template turns left-button down, move and up into
 * the StartResize, UpdateSize and EndResize routed commands. These commands route from the grid's
 * event source up to the enclosing ResizeControl's class bindings. StartResize records the mouse
 * position in screen coordinates and the control's actual size, each UpdateSize sets Width and
 * Height from the mouse offset since then, and EndResize clears the stored element so later moves
 * change nothing. InteriorHeight reports the height taken by the template's border and strip.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Shapes;

namespace Autodesk.Map.Ribbon
{
    /// <summary>
    /// This class can be used to resize a FrameworkElement in a Right-Bottom way. The top-left corner is staying unchanged.
    /// </summary>
    [TemplatePart(Name = "PART_RectStrip", Type = typeof(Rectangle))]
    [TemplatePart(Name = "PART_ResizeBorder", Type = typeof(Border))]
    internal class ResizeControl : ContentControl
    {
        /// <summary>
        /// Class command bindings make every ResizeControl handle the three commands when they are
        /// executed on it or on any element inside it, so no per-instance binding is needed.
        /// </summary>
        static ResizeControl()
        {
            StartResizeCommand = new RoutedCommand("StartResize", typeof(ResizeControl));
            CommandManager.RegisterClassCommandBinding(typeof(ResizeControl), new CommandBinding(StartResizeCommand, OnStartResize));
            UpdateSizeCommand = new RoutedCommand("UpdateSize", typeof(ResizeControl));
            CommandManager.RegisterClassCommandBinding(typeof(ResizeControl), new CommandBinding(UpdateSizeCommand, OnUpdateSize));
            EndResizeCommand = new RoutedCommand("EndResize", typeof(ResizeControl));
            CommandManager.RegisterClassCommandBinding(typeof(ResizeControl), new CommandBinding(EndResizeCommand, OnEndResize));
        }

        #region Commands

        private static RoutedCommand StartResizeCommand;
        private static RoutedCommand UpdateSizeCommand;
        private static RoutedCommand EndResizeCommand;

        public static RoutedCommand StartResize { get { return StartResizeCommand; } }
        public static RoutedCommand UpdateSize { get { return UpdateSizeCommand; } }
        public static RoutedCommand EndResize { get { return EndResizeCommand; } }

        /// <summary>
        /// Element that started the current drag; it is non-null only between StartResize and
        /// EndResize, and OnUpdateSize treats it as the sign that a drag is active.
        /// </summary>
        private FrameworkElement mFrameworkElement = null;
        private Point mResizeOrigin;
        private double mOriginalWidth;
        private double mOriginalHeight;

        private static void OnStartResize(object sender, ExecutedRoutedEventArgs args)
        {
            ResizeControl control = sender as ResizeControl;

            // The command parameter must be a FrameworkElement; ResizeControlGrid passes the
            // element that received the click.
            control.mFrameworkElement = args.Parameter as FrameworkElement;
            if (control.mFrameworkElement == null)
                throw new ArgumentException("Parameter must be a Framework Element");

            // Lifting MaxHeight removes that cap on the height the drag can reach.
            control.MaxHeight = Double.PositiveInfinity;
            // Both here and in OnUpdateSize the mouse position is converted to screen coordinates,
            // so the start point and the current point share one frame.
            control.mResizeOrigin = control.mFrameworkElement.PointToScreen(Mouse.GetPosition(control.mFrameworkElement));
            // Actual sizes are stored rather than Width and Height, which are NaN in WPF until
            // they have been set.
            control.mOriginalWidth = control.ActualWidth; 
            control.mOriginalHeight = control.ActualHeight; 
            args.Handled = true;
        }

        private static void OnUpdateSize(object sender, ExecutedRoutedEventArgs args)
        {
            ResizeControl control = sender as ResizeControl;
            if (control.mFrameworkElement != null)
            {
                Point mouseLocation = control.mFrameworkElement.PointToScreen(Mouse.GetPosition(control.mFrameworkElement));
                double xOffset = 0.0;
                double yOffset = 0.0;
            
                xOffset = mouseLocation.X - control.mResizeOrigin.X;
                yOffset = mouseLocation.Y - control.mResizeOrigin.Y;

                // Example: an original width of 200 with the mouse moved from screen x 500 to 530
                // gives 230; moving to x 250 gives 200 - 250 = -50, which is clamped to 0.
                control.Width = Math.Max(0, control.mOriginalWidth + xOffset);
                control.Height = Math.Max(0, control.mOriginalHeight + yOffset);
            }

            args.Handled = true;
        }


        private static void OnEndResize(object sender, ExecutedRoutedEventArgs args)
        {
            ResizeControl control = sender as ResizeControl;
            if (control.mFrameworkElement != null)
            {
                control.mFrameworkElement = null;
            }

            args.Handled = true;
        }

        #endregion

        #region Template Members

        private Border mBorder;
        private Rectangle mRectStrip;
        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
            // Either part may be absent from the template, which leaves its field null;
            // InteriorHeight then skips it.
            mBorder = this.Template.FindName("PART_ResizeBorder", this) as Border;
            mRectStrip = this.Template.FindName("PART_RectStrip", this) as Rectangle;
        }

        /// <summary>
        /// Sums the border's top and bottom thickness and the strip's actual height. For example,
        /// thicknesses of 1 and 1 with a strip 6 high give 8. The result is 0 when neither part was
        /// found.
        /// </summary>
        internal double InteriorHeight 
        {
            get { double height = 0.0;
                if (mBorder != null)
                {
                    height += mBorder.BorderThickness.Top;
                    height += mBorder.BorderThickness.Bottom;
                }

                if (mRectStrip != null)
                    height += mRectStrip.ActualHeight;

                return height;
            }
        }
        #endregion
    }

    internal class ResizeControlGrid : Grid
    {
        public ResizeControlGrid()
        {
        }

        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonDown(e);

            // Only a single click starts a drag, so the second press of a double click does not
            // restart it.
            if (e.ClickCount == 1)
            {
                FrameworkElement thisControl = e.Source as FrameworkElement;
                if (thisControl != null)
                {
                    // Capturing the mouse keeps move and up events coming to this element after
                    // the pointer leaves it, and the up handler checks for this capture before
                    // ending the drag.
                    thisControl.CaptureMouse();
                    // The element is both the parameter and the target: the command routes up from
                    // it to the ResizeControl, which stores it as the drag element.
                    ResizeControl.StartResize.Execute(thisControl, thisControl);
                    e.Handled = true;
                }
            }
        }
        protected override void OnMouseLeftButtonUp(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonUp(e);

            FrameworkElement thisControl = e.Source as FrameworkElement;
            if (thisControl != null && thisControl.IsMouseCaptured)
            {
                // EndResize runs before the capture is released; a button release on a source
                // without capture ends nothing.
                ResizeControl.EndResize.Execute(null, thisControl);
                thisControl.ReleaseMouseCapture();
                e.Handled = true;
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);

            FrameworkElement thisControl = e.Source as FrameworkElement;
            if (thisControl != null)
            {
                // Sent on every move, even with no button pressed; OnUpdateSize changes the size
                // only while a drag element is stored.
                ResizeControl.UpdateSize.Execute(null, thisControl);
                e.Handled = true;
            }
        }
    }
}
