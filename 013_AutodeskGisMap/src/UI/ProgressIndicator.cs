using System;
using System.Threading;
using System.Windows.Forms;
using System.Drawing;


namespace Autodesk.Gis.Map.UI
{
    /// <summary>
    /// An indicator that can be used as a progress bar or as a "busy" indicator for doing lengthy tasks. It
    /// is completely re-usable, simply call Start() to start the indicator, and call End() to stop it. It will
    /// also automatically be cleaned up when the instance is destroyed, but you should still call End() when
    /// you're done regardless. *** It must be disposed manually, or it will leave an empty dialog on the screen. ***
    /// 
    /// There are also properties that can be set to change the text while it's running. You must check IsInProgress()
    /// to make sure that the dialog hasn't been closed by a user (using the close button or pressing Esc) before
    /// setting these properties. Every time Start() is called, a new dialog is instantiated on a separate thread.
    /// 
    /// See the following page for more information on threading with .NET:
    /// http://www.codeproject.com/cs/designtechniques/aliencoder2.asp
    /// </summary>
    public partial class ProgressIndicator : IDisposable
    {
        private Thread m_thread = null;
        private ProgressControl m_progressDialog = null;
        private bool m_bShowCancel = false;

        /// <summary>
        /// Constructor.
        /// </summary>
        public ProgressIndicator()
        {
            m_bShowCancel = false;
        }

        /// <summary>
        /// Starts the indicator, making it visible on top of the parent window. The parent window
        /// that is passed in determines where the indicator will be located.
        /// </summary>
        /// <param name="title">Text that will be displayed as a title on the indicator.</param>
        /// <param name="message">Text that will be displayed in the body of the indicator.</param>
        /// <param name="delaySeconds">Indicator will remain hidden until after this number of seconds has passed.</param>
        /// <param name="parent">Parent window the indicator is positioned on top of.</param>
        public void Start(string title, string message, int delaySeconds, Control parent)
        {
            Point parentTL = parent.Location;
            Point screenTL = (parent.Parent != null) ? parent.Parent.PointToScreen(parentTL) : parentTL;

            // Half the parent's size is added to the converted corner. For example, an 800x600
            // parent adds (400,300).
            int dlgHalfHeight = (parent.Height) / 2;
            int dlgHalfWidth = (parent.Width) / 2;
            Point target = new Point(screenTL.X + dlgHalfWidth, screenTL.Y + dlgHalfHeight);

            Start(title, message, delaySeconds, target);
        }
        /// <summary>
        /// Starts the indicator, making it visible centered on the given screen location.
        /// </summary>
        /// <param name="title">Text that will be displayed as a title on the indicator.</param>
        /// <param name="message">Text that will be displayed in the body of the indicator.</param>
        /// <param name="delaySeconds">Indicator will remain hidden until after this number of seconds has passed.</param>
        /// <param name="location">Screen point the indicator is centered on.</param>
        public void Start(string title, string message, int delaySeconds, Point location)
        {
            // Closes any dialog left from an earlier Start, so each call gets a fresh dialog and
            // thread.
            End();

            m_progressDialog = new ProgressControl(title, message, delaySeconds, m_bShowCancel);
            int dlgHalfHeight = m_progressDialog.Height / 2;
            int dlgHalfWidth = m_progressDialog.Width / 2;
            // Centres the dialog on the location before its thread starts. For example, a 300x120
            // dialog at (500,400) gets its top-left corner at (350,340).
            m_progressDialog.SetDesktopLocation(location.X - dlgHalfWidth, location.Y - dlgHalfHeight);

            m_thread = new Thread(m_progressDialog.ProgressThreadFunction);
            m_thread.Start();
        }

        /// <summary>
        /// Ends the indicator. It is safe to call this more than once, or if the indicator is not running.
        /// It will kill the form if it is still open and kill the thread it is running on.
        /// </summary>
        public void End()
        {
            if (m_progressDialog != null)
            {
                m_progressDialog.End();
                m_progressDialog = null;
            }

            if (m_thread != null)
            {
                // The thread reference is only dropped here, which makes IsInProgress and
                // IsCanceled both return false from now on.
                m_thread = null;
            }
        }

        /// <summary>
        /// Gets if the progress indicator has been canceled (the dialog was closed).
        /// </summary>
        /// <returns>Returns _true_ if the dialog was closed, _false_ if it is still running.</returns>
        public bool IsCanceled()
        {
            // True once the dialog thread has finished while the indicator is still started. After
            // End, or before any Start, this returns false.
            if (m_thread != null)
                return !m_thread.IsAlive;

            return false;
        }

        /// <summary>
        /// Gets if the progress indicator is running
        /// </summary>
        /// <returns>Returns _true_ if if the dialog is running, _false_ if it is closed or has not been started</returns>
        public bool IsInProgress()
        {
            // True from Start while the dialog thread is still alive; false after End, Dispose,
            // or once the dialog has been closed.
            return (null != m_thread && m_thread.IsAlive);
        }

        /// <summary>
        /// Sets the title of the progress indicator.
        /// </summary>
        public string Title
        {
            set
            {
                // Ignored when no dialog is running. Unlike ShowCancel, the value is not kept for
                // the next Start.
                if (m_progressDialog != null)
                    m_progressDialog.Title = value;
            }
        }

        /// <summary>
        /// Sets the message of the progress indicator.
        /// </summary>
        public string Message
        {
            set
            {
                if (m_progressDialog != null)
                    m_progressDialog.Message = value;
            }
        }

        /// <summary>
        /// Sets if the progress indicator shows the cancel button or not.
        /// </summary>
        public bool ShowCancel
        {
            set
            {
                // Kept so the next Start passes it to the new dialog, even when no dialog exists
                // yet.
                m_bShowCancel = value;
                if (m_progressDialog != null)
                    m_progressDialog.ShowCancel = value;
            }
        }

        #region IDisposable Members

        ~ProgressIndicator()
        {
            Dispose(false);
        }

        /// <summary>
        /// Both paths call End, so the finalizer also tears down a running dialog.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                End();
            }
            else
            {
                End();
            }
        }

        public void Dispose()
        {
            this.Dispose(true);
            // End has already run, so finalization would only repeat it.
            System.GC.SuppressFinalize(this);
        }

        #endregion
    }
}
