/*
 * Application message filter that, while blocking is switched on, swallows mouse button and wheel
 * messages and one further numbered message sent to any window other than a given main window and
 * its descendants. The caller builds it with the main window's handle, registers it with Windows
 * Forms, and toggles IsBlocking around the period to be blocked. Each message examined while
 * blocking re-enumerates the main window's children through the native EnumChildWindows call, with
 * the result list passed to the callback through a GCHandle.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Security.Permissions;

namespace Renritor.Map.Gws
{
   //
   // ////////////////////////////////////////////////////////////////////
   //

   internal class MouseMessageFilter : IMessageFilter
   {
      /// <summary>
      /// Handle of the window whose own messages, and whose child windows' messages, always pass
      /// through.
      /// </summary>
      private IntPtr _QuadatorWindowHandle;
      private bool _isBlocking;
      /// <summary>
      /// Message number swallowed while blocking, in addition to the mouse messages.
      /// </summary>
      private const int BlockedApplicationMessage = 32795;

      static private List<IntPtr> GetChildWindows(IntPtr hwnd)
      {
         List<IntPtr> childWindowHandles = null;
         childWindowHandles = new List<IntPtr>();

         // The list is held in a GCHandle so native code can carry a reference to it as the lParam
         // of each callback; the finally block frees the handle even if enumeration throws.
         GCHandle gcHandle = GCHandle.Alloc(childWindowHandles);
         try
         {
            // The delegate is kept in a local for the whole EnumChildWindows call, which invokes
            // it for each descendant window before returning.
            EnumWindowProc enumChildCallback = new EnumWindowProc(AddChildWindow);
            IntPtr param = GCHandle.ToIntPtr(gcHandle);
            EnumChildWindows(hwnd, enumChildCallback, param);
         }
         finally
         {
            if (gcHandle.IsAllocated)
            {
               gcHandle.Free();
            }
         }

         return childWindowHandles;
      }

      static private bool AddChildWindow(IntPtr hwnd, IntPtr lParam)
      {
         List<IntPtr> childWindowHandles = null;
         // The list is recovered from the lParam supplied by GetChildWindows, and returning true
         // tells EnumChildWindows to continue with the next window.
         GCHandle gcHandle = GCHandle.FromIntPtr(lParam);
         childWindowHandles = gcHandle.Target as List<IntPtr>;

         if (childWindowHandles == null)
         {
            throw new InvalidCastException("GCHandle Target could not be cast as List<IntPtr>");
         }
         childWindowHandles.Add(hwnd);
         return true;
      }

      [DllImport("user32.dll")]
      private static extern bool EnumChildWindows(IntPtr window, EnumWindowProc callback, IntPtr lParam);


      public MouseMessageFilter(IntPtr handle)
      {
         _QuadatorWindowHandle = handle;
         _isBlocking = false;
      }

      #region IMessageFilter Members

      [SecurityPermission(SecurityAction.LinkDemand, Flags = SecurityPermissionFlag.UnmanagedCode)]
      public virtual bool PreFilterMessage(ref Message m)
      {
         // The filter only blocks anything while IsBlocking is true; otherwise every message passes.
         if (!_isBlocking)
         {
            return false;
         }
         // Messages for the main window itself and its child windows
         // are never filtered
         if (m.HWnd == _QuadatorWindowHandle)
         {
            return false;
         }

         // Children are enumerated again for every message, so windows created after the filter
         // was built are exempt too.
         foreach (IntPtr hwnd in GetChildWindows(_QuadatorWindowHandle))
         {
            if (m.HWnd == hwnd)
            {
               return false;
            }
         }

         // Returning true from PreFilterMessage removes the message, so it never reaches its
         // target window.
         if (m.Msg == BlockedApplicationMessage)
         {
            return true;
         }

         // Only the thirteen button and wheel values in MouseMessage are swallowed; any message
         // not listed there, such as mouse movement, passes.
         foreach (var msg in Enum.GetValues(typeof(MouseMessage)))
         {
            if (m.Msg == (int)msg)
            {
               return true;
            }
         }

         return false;
      }

      public bool IsBlocking
      {
         get { return _isBlocking; }
         set { _isBlocking = value; }
      }

      #endregion

      private enum MouseMessage : int
      {
         XBUTTONDBLCLK = 525,
         XBUTTONUP = 524,
         XBUTTONDOWN = 523,
         MOUSEWHEEL = 522,
         MBUTTONDBLCLK = 521,
         MBUTTONUP = 520,
         MBUTTONDOWN = 519,
         RBUTTONDBLCLK = 518,
         RBUTTONUP = 517,
         RBUTTONDOWN = 516,
         LBUTTONDBLCLK = 515,
         LBUTTONUP = 514,
         LBUTTONDOWN = 513,
      }
   }
}
