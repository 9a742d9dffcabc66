using System;
using System.Collections;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.MapPublish.UI
{
	/// <summary>
	/// Summary description for EditAvailabilityEventArgs.
	/// </summary>
	public class EditAvailabilityEventArgs : EventArgs
	{
		#region Properties
		//	Summary:
		//		Gets or sets whether cut operation is available
		public bool Cut
		{
			get{return cut;}
			set{cut = value;}
		}

		//	Summary:
		//		Gets or sets whether delete operation is available
		public bool Delete
		{
			get{return delete;}
			set{delete = value;}
		}

		//	Summary:
		//		Gets or sets whether copy operation is available
		public bool Copy
		{
			get{return copy;}
			set{copy = value;}
		}

		//	Summary:
		//		Gets or sets whether paste operation is available
		public bool Paste
		{
			get{return paste;}
			set{paste = value;}
		}
		#endregion
		#region Public methods
		//	Summary:
		//		Constructor: default, all operations are set to false
		public EditAvailabilityEventArgs(): this(false, false, false, false)
		{
		}

		//	Summary:
		//		Constructor with four parameters
		//	Parameters:
		//		tocut - indicates whether Cut is available
		//		tocopy - indicates whether Copy is available
		//		topaste - indicates whether Paste is available
		//		todelete - indicates whether Delete is available
		public EditAvailabilityEventArgs(bool tocut, bool tocopy, bool topaste, bool todelete)
		{
			// The arguments are positional in the order cut, copy, paste, delete. This differs
			// from the order of the properties.
			cut=tocut;
			paste=topaste;
			copy = tocopy;
			delete = todelete;
		}
		#endregion
		#region Private members
		// indicates whether Cut operation is available
		private bool cut;
		// indicates whether Delete operation is available
		private bool delete;
		// indicates whether Copy operation is available
		private bool copy;
		// indicates whether Paste operation is available
		private bool paste;
	    #endregion
	}

	/// <summary>
	/// Summary description for CutCopyPasteHandler.
	/// </summary>
	public class CutCopyPasteHandler
	{
		#region Public members
		//	Summary:
		//		An event that clents can use to be notified when cut is needed
		public static event EventHandler CutNeeded;

		//	Summary:
		//		An event that clents can use to be notified when delete is needed
		public static event EventHandler DeleteNeeded;

		//	Summary:
		//		An event that clents can use to be notified when copy is needed
		public static event EventHandler CopyNeeded;


		//	Summary:
		//		An event that clents can use to be notified when paste is needed
		public static event EventHandler PasteNeeded;

		//	Summary:
		//		Delegate that clients should implement to get notified of changes
		//		in state of any chages of edit operations such as Cut/Copy/Paste availability
		public delegate void EditAvailabilityEventType(object sender, EditAvailabilityEventArgs args);

		// An event that clients can use to be notified when edit operation availability changes
		public static event EditAvailabilityEventType EditAvailabilityChange;

		// The Edit menu item that controls the Delete operation
		internal static MenuItem menuItemDelete = null;

		// The Edit menu item that controls the Cut operation
		internal static MenuItem menuItemCut = null;

		// The Edit menu item that controls the Copy operation
		internal static MenuItem menuItemCopy = null;

		// The Edit menu item that controls the Paste operation
		internal static MenuItem menuItemPaste = null;
	    #endregion
		#region Private members
		// List of controls in our application that can receive the focus
		private static ArrayList listeners = new ArrayList();

		// Keeps track of whether any registered windows have a different focus after an Idle event
		private static bool dirty = false;
		#endregion

		#region Public methods
		/// <summary>
		/// This runs once, on first use of the type, so the Idle hook attaches on whichever thread
		/// touches the type first. The events are static, so subscribers stay referenced until they
		/// unsubscribe.
		/// </summary>
		static CutCopyPasteHandler()
		{
			Application.Idle += new EventHandler(Application_Idle);
		}

		//	Summary:
		//		Default Constructor
		private CutCopyPasteHandler()
		{
			CutNeeded += new EventHandler(CutCopyPasteHandler_CutNeeded);
			DeleteNeeded += new EventHandler(CutCopyPasteHandler_DeleteNeeded);
			CopyNeeded+=new EventHandler(CutCopyPasteHandler_CopyNeeded);
			PasteNeeded+=new EventHandler(CutCopyPasteHandler_PasteNeeded);
			EditAvailabilityChange+=new EditAvailabilityEventType(CutCopyPasteHandler_EditAvailabilityChange);
		}

		//	Summary:
		//		Handles Cut event
		//	Parameters:
		//		sender - object that raised the event
		//		args - arguments for the event
		private void CutCopyPasteHandler_CutNeeded(object sender, EventArgs e)
		{
		}

		//	Summary:
		//		Handles Delete event
		//	Parameters:
		//		sender - object that raised the event
		//		args - arguments for the event
		private void CutCopyPasteHandler_DeleteNeeded(object sender, EventArgs e)
		{
		}

		//	Summary:
		//		Handles Copy event
		//	Parameters:
		//		sender - object that raised the event
		//		args - arguments for the event
		private void CutCopyPasteHandler_CopyNeeded(object sender, EventArgs e)
		{
		}

		//	Summary:
		//		Handles Paste event
		//	Parameters:
		//		sender - object that raised the event
		//		args - arguments for the event
		private void CutCopyPasteHandler_PasteNeeded(object sender, EventArgs e)
		{
		}

		//	Summary:
		//		Handles ChangeEditState event
		//	Parameters:
		//		sender - object that raised the event
		//		args - arguments for the event
		private void CutCopyPasteHandler_EditAvailabilityChange(object sender, EditAvailabilityEventArgs args)
		{
		}

		//	Summary:
		//		Notifies that a Cut needs to happen
		//	Parameters:
		//		sender - object that raised the event
		public static void DoCutNeeded(object sender)
		{	if (CutNeeded != null)
				CutNeeded(sender, EventArgs.Empty);
		}

		//	Summary:
		//		Notifies that a Delete needs to happen
		//	Parameters:
		//		sender - object that raised the event
		public static void DoDeleteNeeded(object sender)
		{	if (DeleteNeeded != null)
				DeleteNeeded(sender, EventArgs.Empty);
		}

		//	Summary:
		//		Notifies that a Copy needs to happen
		//	Parameters:
		//		sender - object that raised the event
		public static void DoCopyNeeded(object sender)
		{	if (CopyNeeded != null)
				CopyNeeded(sender, EventArgs.Empty);
		}

		//	Summary:
		//		Notifies that a Paste needs to happen
		//	Parameters:
		//		sender - object that raised the event
		public static void DoPasteNeeded(object sender)
		{	if (PasteNeeded != null)
				PasteNeeded(sender, EventArgs.Empty);
		}

		//	Summary:
		//		Notifies that edit state has changed for any of the edit operations
		//	Parameters:
		//		sender - object that raised the event
		//		args - State change arguments for cut/copy/paste operations
		public static void DoEditAvailabilityChange(object sender, EditAvailabilityEventArgs args)
		{	if (EditAvailabilityChange != null)
				EditAvailabilityChange(sender, args);
		}

		// Summary: 
		//		Register a control to be watched by this handler. It is recommended that a parent control, such as a form be
		//		registered and then activity in the child control watches for its Deactivate and Activated events and 
		//		updates the HaveFocus property of this class so that the edit menu behavior is in sync with the window focus.
		// 
		// Arguments: control - The Control that we want to register as a potential window that will hold focus for cut copy paste actions.
		public static void RegisterControl(Control control)
		{	listeners.Add(control);
			// Only the controls in the tree at this moment are hooked. Children added later raise
			// no focus events here. Registering the same control twice hooks its handlers twice.
			if (control != null)
				RegisterControlImpl(control);
		}

		private static void RegisterControlImpl(Control control)
		{	control.GotFocus += new EventHandler(control_GotFocus);
			// Gaining focus and losing focus both just mark dirty. Which control holds the focus
			// is not recorded.
			control.LostFocus += new EventHandler(control_LostFocus);
			foreach(Control child in control.Controls)
			{	RegisterControlImpl(child);
			}
		}

		// Summary: 
		//		This method is used to scan the private arraylist and remove the control from it.
		// 
		// Arguments: 
		//		control - The Control that we registered at some point and now want to de-register.
		public static void DeregisterControl(Control control)
		{	listeners.Remove(control);
			// Unhooking with new delegate instances works because delegates to the same static
			// method compare equal. Each call removes one list entry and one handler per control,
			// so a control registered twice needs two calls.
			if (control != null)
				DeregisterControlImpl(control);
		}

		public static void DeregisterControlImpl(Control control)
		{	control.GotFocus -= new EventHandler(control_GotFocus);
			control.LostFocus -= new EventHandler(control_LostFocus);
			foreach(Control child in control.Controls)
			{	DeregisterControlImpl(child);
			}
		}

		// Summary: 
		//		Call back Method on lost exit of focus and set dirty to true.
		// 
		// Arguments: sender - The Control that lost focus
		//			  e - other event args
		private static void control_LostFocus(object sender, EventArgs e)
		{	dirty = true;
		}

		// Summary: 
		//		Call back Method on receiving focus and set dirty to true.
		// 
		// Arguments: sender - The Control that got focus
		//			  e - other event args
		private static void control_GotFocus(object sender, EventArgs e)
		{	dirty = true;
		}

		// Summary: 
		//		When we are idle, if focus has moved, create a timer control.
		//		We start the timer with a short interval so that after idle processing, the
		//		timer ticks, setting dirty to false.  Between that, if the active
		//		control has the focus, setting dirty to false will not have an effect.
		// 
		// Arguments: sender - object that raised the event
		//			  e - other event args
		private static void Application_Idle(object sender, EventArgs e)
		{	if (dirty)
			{	Timer timer = new Timer();
				// While dirty stays true, every idle pass starts another timer. Each timer
				// disposes itself on its first tick, and the first tick to arrive clears dirty, so
				// any later ticks only clean up.
				timer.Interval = 1;
				timer.Tick += new EventHandler(timer_Tick);
				timer.Start();
			}
		}

		// Summary: 
		//		Stops and disposes of the timer, sets dirty to false
		// 
		// Arguments: sender - The timer that ticked
		//			  e - other event args
		private static void timer_Tick(object sender, EventArgs e)
		{	Timer timer = (Timer)sender;
			// Windows Forms timers tick on the UI thread, like the focus events, so dirty is only
			// touched from that thread here.
			timer.Stop();
			timer.Dispose();
			if (dirty)
				dirty = false;
		}
	    #endregion
	}
}
