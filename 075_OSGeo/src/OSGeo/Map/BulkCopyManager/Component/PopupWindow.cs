/*
 * Shows a borderless, topmost popup list with a drop shadow and a resize grip. It hides itself
 * when the left mouse button is pressed outside its bounds. Setting Values fills the list box, and
 * list selection changes are forwarded through SelectedValueChanged. Each time the form becomes
 * visible, a WH_MOUSE hook is installed for the current thread, and it is removed when the form is
 * hidden; the hook callback compares each left click with the form bounds. Resizing is a
 * three-step mouse sequence on the bottom panel: MouseDown inside the 16x16 grip starts it, each
 * MouseMove applies the size change through timer_Tick, and MouseUp ends it.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace OSGeo.Map.BulkCopyManager.Component
{
public partial class PopupWindow : Form
    {
        //ShowWindow Flag
        private const int SW_SHOWNOACTIVATE = 4;
        /// <summary>
        /// Width in pixels of the shadow strip along the right and bottom edges; DisplayRectangle,
        /// the window region and OnPaint all use it.
        /// </summary>
        private int m_shadeLength = 3;
        private bool m_showShade = true;
        /// <summary>
        /// Holds the array last assigned to Values; the list box keeps its own copy of the items.
        /// </summary>
        private string[] m_values;

        #region Native Methods

        /// <summary>
        /// Used by Show(false) to display the form without activating it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("User32.dll")]
        public static extern int ShowWindow(IntPtr hWnd, short cmdShow);

        /// <summary>
        /// Native hook callback signature: nCode, the mouse message in wParam, and message data in
        /// lParam.
        /// </summary>
        public delegate IntPtr MouseProcCallback(int nCode, IntPtr wParam, IntPtr lParam);

        // HOOK CONSTS
        private const int WH_MOUSE = 7;
        //鼠标点击行为
        private const int WM_LBUTTONDOWN = 0x201;
        /// <summary>
        /// Also catches left clicks in non-client areas such as title bars of windows on the same
        /// thread, so those clicks can close the popup too.
        /// </summary>
        private const int WM_NCLBUTTONDOWN = 0xA1;
        private const int WM_LBUTTONUP = 0x202;
        /// <summary>
        /// Kept in a field so the delegate stays reachable while native code holds its function
        /// pointer; if it were only a local, the garbage collector could free it while the hook is
        /// still installed.
        /// </summary>
        private MouseProcCallback mouseProcCallback;

        // HOOK DELEGATE
        [System.Runtime.InteropServices.DllImport("User32.dll", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
        public static extern IntPtr SetWindowsHookEx(int idHook, IntPtr lpfn, IntPtr hMod, uint dwThreadId);

        /// <summary>
        /// Removes the hook installed when the form became visible.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("User32.dll", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
        public static extern bool UnhookWindowsHookEx(IntPtr hhk);

        /// <summary>
        /// Passes each mouse message on to the next hook in the chain.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("User32.dll", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
        public static extern IntPtr CallNextHookEx(IntPtr hhk, int nCode, IntPtr wParam, IntPtr lParam);

        /// <summary>
        /// Supplies the thread id that limits the hook to mouse messages for this UI thread.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("Kernel32.dll", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
        public static extern uint GetCurrentThreadId();
        #endregion
        #region
        // Property: Values
        public string[] Values
        {
            // Replaces the whole list box contents with the new array rather than appending to it.
            set
            {
                m_values = value;
                m_lboxOptions.Items.Clear();
                m_lboxOptions.Items.AddRange(value);
            }
            get { return m_values; }
        }

        // Property: SelectedValue
        public string SelectedValue
        {
            get
            {
                // Returns an empty string instead of null when nothing is selected.
                if (m_lboxOptions.SelectedItem == null)
                {
                    return string.Empty;
                }
                else
                {
                    return m_lboxOptions.SelectedItem.ToString();
                }
            }
        }
        // Property: ShadeLength
        public int ShadeLength
        {
            // Changing this does not reshape the window region until the next size change, because
            // the region is built only in OnSizeChanged.
            set
            {
                m_shadeLength = value;
            }
            get
            {
                return m_shadeLength;
            }
        }
        // Property: ShowShade
        public bool ShowShade
        {
            // Affects only DisplayRectangle; the region and the painted shadow always use
            // ShadeLength, whatever this flag is.
            set
            {
                m_showShade = value;
            }
            get
            {
                return m_showShade;
            }
        }
        #endregion
        public PopupWindow()
        {
            this.InitializeComponent();

            // Created once, so the same delegate is used each time the hook is installed.
            mouseProcCallback = new MouseProcCallback(MouseHandle);
        }

        // Property: DisplayRectangle
        public override System.Drawing.Rectangle DisplayRectangle
        {
            get
            {
                if (ShowShade == true)
                {
                    // Shrinks the client area so docked content leaves room for the shadow. For
                    // example, a 172x165 form with ShadeLength 3 gives a 169x162 display
                    // rectangle.
                    return new Rectangle(0, 0, this.Width - ShadeLength, this.Height - ShadeLength);
                }
                else
                {
                    return base.DisplayRectangle;
                }
            }
        }
        protected override void OnSizeChanged(System.EventArgs e)
        {
            base.OnSizeChanged(e);

            // The eight-point polygon cuts the top-right and bottom-left corners out of the shadow
            // so it looks offset. For a 172x165 form with shade 3, the points are (0,0), (169,0),
            // (169,3), (172,3), (172,165), (3,165), (3,162), (0,162).
            GraphicsPath path = new GraphicsPath();
            path.AddPolygon(new Point[] {
                                            new Point(0,0),
                                            new Point(this.Width - ShadeLength, 0),
                                            new Point(this.Width - ShadeLength, ShadeLength),
                                            new Point(this.Width, ShadeLength),
                                            new Point(this.Width, this.Height),
                                            new Point(ShadeLength, this.Height),
                                            new Point(ShadeLength, this.Height - ShadeLength),
                                            new Point(0, this.Height - ShadeLength)                                            
                                        });
            this.Region = new Region(path);
            // The path can be disposed once the Region has been built from it; Invalidate then
            // repaints the shadow at the new size.
            path.Dispose();
            this.Invalidate();
        }

        protected override void OnPaint(System.Windows.Forms.PaintEventArgs e)
        {
            base.OnPaint(e);
            // The first rectangle is the right shadow strip (x = Width-3, y from 3 down to
            // Height). The second is the bottom strip (y = Height-3, x from 3 across to Width).
            // Both lie inside the region cut in OnSizeChanged.
            e.Graphics.FillRectangle(Brushes.Gray, new Rectangle(this.Width - ShadeLength, ShadeLength, ShadeLength, this.Height - ShadeLength));
            e.Graphics.FillRectangle(Brushes.Gray, new Rectangle(ShadeLength, this.Height - ShadeLength, this.Width - ShadeLength, ShadeLength));
        }
        // Event: SelectedValueChanged
        public event EventHandler SelectedValueChanged;
        //Hook Mouse
        //此应用程序定义的函数
        private IntPtr MouseHandle(int nCode, IntPtr wParam, IntPtr lParam)
        {
            // A negative nCode means the message must be passed on untouched, without processing.
            if (nCode < 0)
            {
                return CallNextHookEx(hhook, nCode, wParam, lParam);
            }

            // For a WH_MOUSE hook, wParam carries the mouse message identifier.
            int whichMessage = wParam.ToInt32();

            if (whichMessage == WM_NCLBUTTONDOWN || whichMessage == WM_LBUTTONDOWN)// 区分左键点击
            {
                //左键点击
                // mouse button events out of bounds, cancel this window 
                Point p = this.PointToClient(Control.MousePosition);//将屏幕坐标转化为窗口坐标点
                // The test uses the full form bounds, shadow included, so a click on the shadow
                // does not close the popup.
                Rectangle r = new Rectangle(0, 0, this.Width, this.Height);
                if (!r.Contains(p))
                {
                    // Hiding raises VisibleChanged, which removes this hook.
                    this.Hide();
                }
            }
            // The message is always passed on, so the click still reaches its target window after
            // the popup hides.
            return CallNextHookEx(hhook, nCode, wParam, lParam);
        }
        #region resize funtion

        //Resize 起始的鼠标点
        Point startPos;
        //放大大图标的panel绘制缩小符号
        private void m_panelBottom_Paint(object sender, PaintEventArgs e)
        {
            // The grip glyph fills the rightmost 16 pixels of the bottom panel, drawn as three
            // pairs of parallel diagonal lines that get shorter toward the corner.
            int x = m_panelBottom.Width - 16;

            e.Graphics.DrawLine(Pens.Black, new Point(x, 16), new Point(x + 14, 2));
            e.Graphics.DrawLine(Pens.Black, new Point(x + 1, 16), new Point(x + 14, 3));

            e.Graphics.DrawLine(Pens.Black, new Point(x + 4, 16), new Point(x + 14, 6));
            e.Graphics.DrawLine(Pens.Black, new Point(x + 5, 16), new Point(x + 14, 7));

            e.Graphics.DrawLine(Pens.Black, new Point(x + 8, 16), new Point(x + 14, 10));
            e.Graphics.DrawLine(Pens.Black, new Point(x + 9, 16), new Point(x + 14, 11));
        }
        //Resize 鼠标形状控制
        private void m_panelBottom_MouseHover(object sender, System.EventArgs e)
        {
            Point p = m_panelBottom.PointToClient(Control.MousePosition);
            if (new Rectangle(m_panelBottom.Width - 16, 0, 16, 16).Contains(p))
            {
                this.Cursor = Cursors.SizeNWSE;
            }
            else
            {
                this.Cursor = Cursors.Default;
            }
        }

        private void m_panelBottom_MouseMove(object sender, MouseEventArgs e)
        {
            // While a resize is in progress, each mouse move applies the size change at once by
            // calling the tick handler directly.
            if (m_startResize)
            {
                this.timer_Tick(sender, e);
            }
            else
            {
                Point p = e.Location;
                if (new Rectangle(m_panelBottom.Width - 16, 0, 16, 16).Contains(p))
                {
                    this.Cursor = Cursors.SizeNWSE;
                }
                else
                {
                    this.Cursor = Cursors.Default;
                }
            }
        }

        private void m_panelBottom_MouseDown(object sender, MouseEventArgs e)
        {
            // Resizing starts only from the 16x16 grip in the panel's right corner. startPos is
            // stored in screen coordinates because the panel moves as the form resizes, which
            // would make panel-relative points drift.
            if (new Rectangle(m_panelBottom.Width - 16, 0, 16, 16).Contains(e.Location))
            {
                startPos = m_panelBottom.PointToScreen(e.Location);

                m_startResize = true;
                this.Cursor = Cursors.SizeNWSE;
            }
        }

        private void m_panelBottom_MouseUp(object sender, MouseEventArgs e)
        {
            m_startResize = false;
            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// True from a MouseDown on the grip until the next MouseUp; MouseMove reads it to choose
        /// between resizing and just updating the cursor.
        /// </summary>
        bool m_startResize = false;

        private void m_panelBottom_MouseLeave(object sender, System.EventArgs e)
        {
            this.Cursor = Cursors.Default;
        }

        private void timer_Tick(object sender, EventArgs e)
        {
            // The grip rectangle in screen coordinates, used to decide when growing is allowed.
            Rectangle rArea = m_panelBottom.RectangleToScreen(new Rectangle(m_panelBottom.Width - 16, 0, 16, 16));

            Point tmpPos = Control.MousePosition;

            // Growth is accepted only once the cursor has passed the grip's right edge. Shrinking
            // is rejected outright if the width would fall below 100. For example, with width 120
            // and a move of -40, the result would be 80, so deltX becomes 0 instead of being
            // clamped to 100.
            int deltX = tmpPos.X - startPos.X;
            if (deltX > 0)//扩大
            {
                if (tmpPos.X < rArea.Right)
                {
                    deltX = 0;//鼠标未移动到小箭头位置时候不允许扩大
                }
            }
            else if (deltX < 0)//缩小
            {
                if (Size.Width + deltX < 100)
                {
                    deltX = 0;//缩小后宽度小于100时，不允许再缩小
                }
            }
            // The same rules apply vertically: growth needs the cursor below the grip's bottom
            // edge, and shrinking is refused if the height would fall below 150.
            int deltY = tmpPos.Y - startPos.Y;
            if (deltY > 0)
            {
                if (tmpPos.Y < rArea.Bottom)
                {
                    deltY = 0;
                }
            }
            else if (deltY < 0)
            {
                if (Size.Height + deltY < 150)
                {
                    deltY = 0;
                }
            }
            //清除原来铺画的放大小图标
            this.m_panelBottom.Invalidate(Rectangle.Inflate(new Rectangle(m_panelBottom.Width - 16, 0, 16, 16), 2, 2));

            // startPos advances even when a delta was zeroed, so movement rejected on this call is
            // discarded rather than carried over to the next one.
            Size = new Size(Size.Width + deltX, Size.Height + deltY);
            startPos = tmpPos;

            //重绘放大小图标
            m_panelBottom.Invalidate(Rectangle.Inflate(new Rectangle(m_panelBottom.Width - 16, 0, 16, 16), 2, 2));
        }        
        #endregion
        #region
        /// <summary>
        /// True uses the normal Form.Show, which activates the form; false shows it with
        /// SW_SHOWNOACTIVATE, so keyboard focus stays with the window that had it.
        /// </summary>
        public void Show(bool bActive)
        {
            if (bActive == true)
                base.Show();
            else
            {
                ShowWindow(this.Handle, SW_SHOWNOACTIVATE);
            }
        }
        #endregion

        //弹出窗口时保存鼠标点击事件，点击窗口外部事件会隐藏窗口
        private void PopupListForm_VisibleChanged(object sender, EventArgs e)
        {
            // The hook is limited to the current thread, so it only sees mouse messages for this
            // UI thread's windows. The handle is kept in hhook for CallNextHookEx and for removal.
            if (this.Visible)
            {
                hhook = SetWindowsHookEx(WH_MOUSE, System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(mouseProcCallback), IntPtr.Zero, GetCurrentThreadId());
            }
            else
            {
                // Removing the hook on hide pairs each install with one uninstall.
                UnhookWindowsHookEx(hhook);
            }
        }

        /// <summary>
        /// Handle of the installed mouse hook; set when the form is shown and passed to
        /// CallNextHookEx and UnhookWindowsHookEx.
        /// </summary>
        private IntPtr hhook;

        private void m_lboxOptions_SelectedValueChanged(object sender, EventArgs e)
        {
            // Re-raises the list box event to subscribers, with the list box as sender.
            if(SelectedValueChanged != null)
            {
                SelectedValueChanged(sender, e);
            }
        }
    }
}
