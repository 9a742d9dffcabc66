/*
 * Shows a progress dialog next to the main AutoCAD window and hands status text, percentage and
 * cancel state between the caller and that dialog. The constructor opens a modeless StatusForm and
 * blocks until the form's callback passes back an IStatusDisplay. That callback then waits until
 * Dispose pulses it. In continuous mode the callback opens a second, continuous form, and that
 * form's callback does the same handshake.
 */
using System;
using System.Runtime.InteropServices;
using System.Threading;
using Autodesk.AutoCAD.ApplicationServices;
using Renritor.Data.Util;
namespace Renritor.Plot.Api
{
	public class PltProgressBar : IDisposable
	{
		/// <summary>
		/// When true, percentage writes are ignored and status writes skip the form refresh.
		/// </summary>
		private bool continuous;
		/// <summary>
		/// Set once the handshake has been released, so a repeated Dispose does not pulse or reset
		/// again.
		/// </summary>
		private bool finisheWork;
		private bool cancelClicked;
		private StatusForm<object> statusForm;
		/// <summary>
		/// Supplied by a form callback; the property accessors read and write through it, and it is
		/// null again after release.
		/// </summary>
		private IStatusDisplay jobResult;
		private string m_message;
		private void init(bool isContinuous, bool allowCancel)
		{
			finisheWork = false;
			cancelClicked = false;
			continuous = isContinuous;
			statusForm = new StatusForm<object>(CreateStatusBar);
			statusForm.Maximum = 100;
			statusForm.Type = RenritorProgressBarType.SmallBar;
			statusForm.CancelClicked += cancelDialog_CancelClicked;
			statusForm.CancelButtonVisible = allowCancel;
			statusForm.CancelButtonEnabled = allowCancel;
			Application.ShowModelessDialog(new WindowHandleWrapper(Application.MainWindow.Handle), statusForm, false);
			statusForm.Status = string.Empty;
			using (new GcRootHandle(this))
			{
				if (jobResult == null)
				{
					// Blocks until a callback stores jobResult and calls PulseAll; the null check
					// avoids waiting when it is already set.
					Monitor.Wait(this);
				}
			}
		}
		private void CreateStatusBar(IStatusDisplay jobResult, params object[] arguments)
		{
			if (!continuous)
			{
				using (new GcRootHandle(this))
				{
					this.jobResult = jobResult;
					Monitor.PulseAll(this);
					// Keeps the callback open until ReleaseWindow pulses, so the form stays alive
					// while progress is reported.
					Monitor.Wait(this);
					return;
				}
			}
			object[] array = new object[0];
			StatusForm<object>.ShowContinuousForm(string.Empty, CreateContinuousStatusBar, array);
		}
		private void CreateContinuousStatusBar(IStatusDisplay jobResult, params object[] arguments)
		{
			using (new GcRootHandle(this))
			{
				this.jobResult = jobResult;
				Monitor.PulseAll(this);
				Monitor.Wait(this);
			}
		}
		private void cancelDialog_CancelClicked(object sender, EventArgs e)
		{
			statusForm.CancelButtonEnabled = false;
			cancelClicked = true;
		}
		public PltProgressBar([MarshalAs(UnmanagedType.U1)] bool isContinuous, [MarshalAs(UnmanagedType.U1)] bool allowCancel)
		{
			init(isContinuous, allowCancel);
		}
		public PltProgressBar([MarshalAs(UnmanagedType.U1)] bool isContinuous)
		{
			init(isContinuous, false);
		}
		public PltProgressBar()
		{
			init(false, false);
		}
		public string StatusMessage
		{
			set
			{
				jobResult.Status = value;
				if (!continuous)
				{
					statusForm.Update();
				}
			}
			get
			{
				string status = jobResult.Status;
				return status;
			}
		}
		public int ProgressPercentage
		{
			set
			{
				if (continuous)
				{
					return;
				}
				// Clamps the value into 0–100, so 150 becomes 100 and -5 becomes 0.
				if (value < 0)
				{
					value = 0;
				}
				if (value > 100)
				{
					value = 100;
				}
				jobResult.Value = value;
				statusForm.Update();
			}
			get
			{
				int value = jobResult.Value;
				return value;
			}
		}
		public bool CancelClicked
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get
			{
				return cancelClicked;
			}
		}
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				ReleaseWindow();
			}
		}
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		private void ReleaseWindow()
		{
			if (!finisheWork)
			{
				// Shows a full bar before the handshake is released, unless it was already
				// released.
				ProgressPercentage = 100;
			}
			using (new GcRootHandle(this))
			{
				if (!finisheWork)
				{
					Monitor.PulseAll(this);
					jobResult = null;
					finisheWork = true;
				}
			}
		}
	}
}
