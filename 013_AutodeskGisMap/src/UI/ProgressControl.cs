using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.UI
{
    /// <summary>
    /// Progress window. A worker thread shows it after an optional delay, and any thread can
    /// end it through End. End only sets Ended; the next paint of the picture box sees that flag
    /// and closes the form.
    /// </summary>
    internal class ProgressControl : Form
    {
        private System.Windows.Forms.Label progressMessage;
        private System.Windows.Forms.PictureBox picBoxProgress;
        private System.Drawing.Bitmap animatedImage;
        private System.Windows.Forms.Button btnCancel;

        private bool currentlyAnimating = false;

        #region Delegates

        private delegate void EndDelegate();
        private delegate void ProgressThreadDelegate();
        private delegate void SetMessageDelegate(string value);
        private delegate void SetShowCancelDelegate(bool value);
        private delegate void SetTitleDelegate(string value);

        #endregion Delegates

        private ProgressThreadDelegate m_ProgressThreadDelegate = null;
        private int m_delaySeconds = 0;
        private EndDelegate m_EndDelegate = null;
        private SetTitleDelegate m_SetTitleDelegate = null;
        private SetMessageDelegate m_SetMessageDelegate = null;
        private SetShowCancelDelegate m_SetShowCancelDelegate = null;

        /// <summary>
        /// Builds the dialog on the caller's thread without showing it; ProgressThreadFunction
        /// shows it later on the thread that runs it.
        /// </summary>
        public ProgressControl(string title, string message, int delaySeconds, bool showCancel)
        {
            InitializeComponent();
            animatedImage = (System.Drawing.Bitmap)new ComponentResourceManager(typeof(ProgressControl)).GetObject("animatedImage");

            m_delaySeconds = delaySeconds;
            m_ProgressThreadDelegate = new ProgressThreadDelegate(ProgressThreadInternal);
            m_EndDelegate = new EndDelegate(EndInternal);
            m_SetTitleDelegate = new SetTitleDelegate(SetTitleInternal);
            m_SetMessageDelegate = new SetMessageDelegate(SetMessageInternal);
            m_SetShowCancelDelegate = new SetShowCancelDelegate(SetShowCancelInternal);

            SetTitleInternal(title);
            SetMessageInternal(message);
            SetShowCancelInternal(showCancel);
        }

        /// <summary>
        /// When called off the form's thread and a marshalling delegate is set, the body runs on
        /// the form's thread. Otherwise it runs on the caller's thread, so the dialog's message
        /// loop belongs to that thread.
        /// </summary>
        public void ProgressThreadFunction()
        {
            if (this.InvokeRequired && m_ProgressThreadDelegate != null)
            {
                this.Invoke(m_ProgressThreadDelegate);
            }
            else
            {
                ProgressThreadInternal();
            }
        }
        /// <summary>
        /// Polls once per Module1.Sleep(1), so an End during the delay skips showing the dialog
        /// entirely. The window's loop on this thread blocks until the form closes. Dispose runs
        /// whether or not the dialog was shown, so an instance is shown at most once.
        /// </summary>
        private void ProgressThreadInternal()
        {
            if (m_delaySeconds > 0)
            {
                DateTime startTime = DateTime.Now;
                while (true)
                {
                    Module1.Sleep(1);
                    DateTime currentTime = DateTime.Now;
                    if (Ended)
                        break;
                    TimeSpan elapsedTime = currentTime - startTime;
                    // Uses the total seconds of the elapsed span. With m_delaySeconds of 2, the
                    // loop exits once two whole seconds have passed.
                    if (elapsedTime.TotalSeconds >= m_delaySeconds)
                        break;
                }
            }

            if (!Ended)
            {
                // Keeps the progress window above the host application's windows while it is
                // up. Its loop is this thread's own: ShowDialog is modal only to its own thread's
                // windows on Windows, but under Mono it walks the open forms every thread shares,
                // disabling and enabling the other thread's, while that thread opens and closes
                // forms ("Collection was modified").
                TopMost = true;
                Application.Run(this);
            }
            Dispose();
        }

        private bool m_ended = false;

        /// <summary>
        /// A dialog that the user already closed is disposed and has no thread left to marshal
        /// to (Mono still reports InvokeRequired for it), so End only sets the flag then.
        /// </summary>
        public void End()
        {
            if (this.InvokeRequired && m_EndDelegate != null && !IsDisposed)
            {
                this.Invoke(m_EndDelegate);
            }
            else
            {
                EndInternal();
            }
        }
        public string Title
        {
            set
            {
                if (this.InvokeRequired && m_SetTitleDelegate != null)
                {
                    object[] args = new object [1];
                    args[0] = value;
                    this.Invoke(m_SetTitleDelegate,args);
                }
                else
                {
                    SetTitleInternal(value);
                }
            }
        }
        public string Message
        {
            set
            {
                if (this.InvokeRequired && m_SetMessageDelegate != null)
                {
                    object[] args = new object[1];
                    args[0] = value;
                    this.Invoke(m_SetMessageDelegate, args);
                }
                else
                {
                    SetMessageInternal(value);
                }
            }
        }
        public bool ShowCancel
        {
            set
            {
                if (this.InvokeRequired && m_SetShowCancelDelegate != null)
                {
                    object[] args = new object[1];
                    args[0] = value;
                    this.Invoke(m_SetShowCancelDelegate, args);
                }
                else
                {
                    SetShowCancelInternal(value);
                }
            }
        }

        #region Properties

        /// <summary>
        /// The setter holds the same lock on this as the paint handler and the Set*Internal
        /// methods, so a change to Ended never lands in the middle of a paint. The getter reads
        /// without the lock.
        /// </summary>
        public bool Ended
        {
            set
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    m_ended = value;
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            get
            {
                return m_ended;
            }
        }
        #endregion Properties


        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProgressControl));
            this.progressMessage = new System.Windows.Forms.Label();
            this.picBoxProgress = new System.Windows.Forms.PictureBox();
            this.btnCancel = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.picBoxProgress)).BeginInit();
            this.SuspendLayout();
            // 
            // progressMessage
            // 
            resources.ApplyResources(this.progressMessage, "progressMessage");
            this.progressMessage.Name = "progressMessage";
            // 
            // picBoxProgress
            // 
            resources.ApplyResources(this.picBoxProgress, "picBoxProgress");
            this.picBoxProgress.Name = "picBoxProgress";
            this.picBoxProgress.TabStop = false;
            this.picBoxProgress.Paint += new System.Windows.Forms.PaintEventHandler(this.picBoxProgress_Paint);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // ProgressControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.picBoxProgress);
            this.Controls.Add(this.progressMessage);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ProgressControl";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            ((System.ComponentModel.ISupportInitialize)(this.picBoxProgress)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        /// <summary>
        /// ImageAnimator raises this on its own timer thread. Invalidate only queues a repaint, and
        /// the repaint runs on the form's thread.
        /// </summary>
        void OnFrameChanged(object o, EventArgs e)
        {
            picBoxProgress.Invalidate();
        }

        /// <summary>
        /// Closing happens here rather than in End because paint runs on the dialog's own thread.
        /// Each animation frame invalidates the picture box, so a set Ended is noticed by the next
        /// frame.
        /// </summary>
        private void picBoxProgress_Paint(object sender, PaintEventArgs e)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                //The right position for this code is in this function body because the Ended property will be set.
                if (Ended == true)
                {
                    // Stop the animation if it is running.
                    if (currentlyAnimating == true)
                    {
                        // Must pass the same handler given to Animate. Otherwise frame-change
                        // callbacks keep arriving for a form that is closing.
                        System.Drawing.ImageAnimator.StopAnimate(animatedImage, new System.EventHandler(this.OnFrameChanged));
                        currentlyAnimating = false;
                    }

                    Close();
                    return;
                }

                // Begin the animation only once.
                AnimateImage();
                // Advances animatedImage to its current frame before it is drawn.
                System.Drawing.ImageAnimator.UpdateFrames();
                //Draw the current frame of the image. 
                Point point = new Point(0, 0);
                e.Graphics.DrawImage(animatedImage, point);
                return;
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Registers with ImageAnimator only once. currentlyAnimating stops every repaint from
        /// adding another frame-changed subscription.
        /// </summary>
        private void AnimateImage()
        {
            if (!currentlyAnimating)
            {
                // Begin the animation only once.
                System.Drawing.ImageAnimator.Animate(animatedImage, new System.EventHandler(this.OnFrameChanged));
                currentlyAnimating = true;
            }
        }

        private void EndInternal()
        {
            Ended = true;
        }

        private void SetTitleInternal(String value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                this.Text = value;
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        private void SetMessageInternal(String value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                progressMessage.Text = value;
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        private void SetShowCancelInternal(bool value)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                btnCancel.Visible = value;
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Cancel ends the dialog the same way End does; the form closes at the next paint.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            EndInternal();
        }
    }
}
