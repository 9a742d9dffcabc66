// Stand-in for the Windows keyboard functions of user32 (MapVirtualKey, GetKeyState, GetKeyNameText)
// and its SendMessage to a tree view, managed side of native/HostUser32.c (libHostUser32.so, which
// 002's AcCui.dll.config and 003's AcCustomize.dll.config map user32.dll to): the CAD host's keyboard,
// a US layout: a virtual key's scan code, a scan code's key name, and the lock keys' state as the host's
// windowing system has it; a tree item's state image (its check box) as the native tree keeps it; a
// window's text (SetWindowText) as the native control takes it; PeekMessage (075's OSGeo.exe.config)
// over Mono's own message queue.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using CadHost.Native;

namespace CadHost
{
    public static class NativeBridge
    {
        [DllImport("HostUser32", EntryPoint = "Host_Register")]
        private static extern void RegisterUser32(string name, IntPtr function);

        public static void Register()
        {
            NativeEntries.Register(RegisterUser32, typeof(NativeBridge));
        }

        private static readonly Dictionary<uint, uint> scanCodes = new Dictionary<uint, uint>();
        private static readonly Dictionary<uint, string> names = new Dictionary<uint, string>();

        private static void Key(Keys key, uint scanCode, string name)
        {
            scanCodes[(uint)key] = scanCode & 0xff;
            names[scanCode] = name;
        }

        static NativeBridge()
        {
            foreach (string row in new[] { "1234567890\x02", "QWERTYUIOP\x10", "ASDFGHJKL\x1e", "ZXCVBNM\x2c" })
                for (int i = 0; i < row.Length - 1; i++)
                    Key((Keys)row[i], row[row.Length - 1] + (uint)i, row[i].ToString());
            for (int i = 0; i < 12; i++)
                Key(Keys.F1 + i, i < 10 ? 0x3bu + (uint)i : 0x57u + (uint)i - 10, "F" + (i + 1));
            // Keys that share a scan code with a key of the number pad are told apart by the extended bit (0x100).
            Key(Keys.Escape, 0x01, "Esc"); Key(Keys.OemMinus, 0x0c, "-"); Key(Keys.Oemplus, 0x0d, "="); Key(Keys.Back, 0x0e, "Backspace");
            Key(Keys.Tab, 0x0f, "Tab"); Key(Keys.OemOpenBrackets, 0x1a, "["); Key(Keys.OemCloseBrackets, 0x1b, "]"); Key(Keys.Return, 0x1c, "Enter");
            Key(Keys.ControlKey, 0x1d, "Ctrl"); Key(Keys.OemSemicolon, 0x27, ";"); Key(Keys.OemQuotes, 0x28, "'"); Key(Keys.Oemtilde, 0x29, "`");
            Key(Keys.ShiftKey, 0x2a, "Shift"); Key(Keys.OemPipe, 0x2b, "\\"); Key(Keys.Oemcomma, 0x33, ","); Key(Keys.OemPeriod, 0x34, ".");
            Key(Keys.OemQuestion, 0x35, "/"); Key(Keys.Multiply, 0x37, "Num *"); Key(Keys.Menu, 0x38, "Alt"); Key(Keys.Space, 0x39, "Space");
            Key(Keys.Capital, 0x3a, "Caps Lock"); Key(Keys.NumLock, 0x45, "Num Lock"); Key(Keys.Scroll, 0x46, "Scroll Lock"); Key(Keys.OemBackslash, 0x56, "\\");
            Key(Keys.NumPad7, 0x47, "Num 7"); Key(Keys.NumPad8, 0x48, "Num 8"); Key(Keys.NumPad9, 0x49, "Num 9"); Key(Keys.Subtract, 0x4a, "Num -");
            Key(Keys.NumPad4, 0x4b, "Num 4"); Key(Keys.NumPad5, 0x4c, "Num 5"); Key(Keys.NumPad6, 0x4d, "Num 6"); Key(Keys.Add, 0x4e, "Num +");
            Key(Keys.NumPad1, 0x4f, "Num 1"); Key(Keys.NumPad2, 0x50, "Num 2"); Key(Keys.NumPad3, 0x51, "Num 3"); Key(Keys.NumPad0, 0x52, "Num 0");
            Key(Keys.Decimal, 0x53, "Num Del");
            Key(Keys.Home, 0x147, "Home"); Key(Keys.Up, 0x148, "Up"); Key(Keys.Prior, 0x149, "Page Up"); Key(Keys.Left, 0x14b, "Left");
            Key(Keys.Right, 0x14d, "Right"); Key(Keys.End, 0x14f, "End"); Key(Keys.Down, 0x150, "Down"); Key(Keys.Next, 0x151, "Page Down");
            Key(Keys.Insert, 0x152, "Insert"); Key(Keys.Delete, 0x153, "Delete");
        }

        /// <summary>Map type 0: a virtual key's scan code (0 for a key the keyboard lacks); the other
        /// translations are not asked for.</summary>
        [NativeEntry("MapVirtualKey")]
        private static uint MapVirtualKey(uint code, uint mapType)
        {
            uint scanCode;
            return mapType == 0 && scanCodes.TryGetValue(code, out scanCode) ? scanCode : 0;
        }

        /// <summary>The window messages waiting are handled here (Mono's Windows Forms keeps its own queue); none is left.</summary>
        [NativeEntry("PeekMessage")]
        private static int PeekMessage(IntPtr message, IntPtr window, uint first, uint last, uint remove)
        {
            Application.DoEvents();
            return 0;
        }

        /// <summary>The low bit is set while a lock key (Caps Lock, Num Lock, Scroll Lock) is on.</summary>
        [NativeEntry("GetKeyState")]
        private static short GetKeyState(int key)
        {
            bool lockKey = key == (int)Keys.Capital || key == (int)Keys.NumLock || key == (int)Keys.Scroll;
            return (short)(lockKey && Host.HasDisplay && Control.IsKeyLocked((Keys)key) ? 1 : 0);
        }

        /// <summary>The name of the key whose scan code (with the extended bit) is in bits 16-24 of
        /// lParam, written as 8-bit text into the caller's buffer of size characters.</summary>
        [NativeEntry("GetKeyNameText")]
        private static int GetKeyNameText(IntPtr lParam, IntPtr buffer, int size)
        {
            string name;
            if (size <= 0)
                return 0;
            if (!names.TryGetValue((uint)(lParam.ToInt64() >> 16) & 0x1ff, out name))
                name = "";
            byte[] text = Encoding.ASCII.GetBytes(name.Length < size ? name : name.Substring(0, size - 1));
            Marshal.Copy(text, 0, buffer, text.Length);
            Marshal.WriteByte(buffer, text.Length, 0);
            return text.Length;
        }

        private const uint TVM_GETITEMA = 0x1100 + 12, TVM_SETITEMA = 0x1100 + 13, TVIF_STATE = 8, TVIS_STATEIMAGEMASK = 0xF000;

        /// <summary>The head of the native TVITEM: what an item message names and sets.</summary>
        [StructLayout(LayoutKind.Sequential)]
        private struct TVITEM
        {
            public uint mask;
            public IntPtr hItem;
            public uint state;
            public uint stateMask;
        }

        private static readonly System.Reflection.FieldInfo nodeChecked = typeof(TreeNode).GetField("check", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);

        /// <summary>A tree view's TVM_SETITEMA / TVM_GETITEMA of an item's state image (bits 12-15 of its
        /// state: 0 none, 1 unchecked, 2 checked, 3 partly): kept as the node's StateImageIndex and shown as
        /// its check box (ticked for 2); an item of a tree with check boxes starts unchecked, as the native
        /// tree gives it. Nonzero when the item was found; other messages and windows answer 0.</summary>
        [NativeEntry("SendMessage")]
        private static IntPtr SendMessage(IntPtr window, uint message, IntPtr wParam, IntPtr lParam)
        {
            TreeView tree = Control.FromHandle(window) as TreeView;
            if (tree == null || lParam == IntPtr.Zero || (message != TVM_GETITEMA && message != TVM_SETITEMA))
                return IntPtr.Zero;
            TVITEM item = (TVITEM)Marshal.PtrToStructure(lParam, typeof(TVITEM));
            TreeNode node = TreeNode.FromHandle(tree, item.hItem);
            if (node == null)
                return IntPtr.Zero;
            if ((item.mask & TVIF_STATE) != 0 && (item.stateMask & TVIS_STATEIMAGEMASK) != 0)
            {
                if (message == TVM_SETITEMA)
                {
                    node.StateImageIndex = (int)((item.state & TVIS_STATEIMAGEMASK) >> 12);
                    if (nodeChecked != null)
                        nodeChecked.SetValue(node, node.StateImageIndex == 2);
                    tree.Invalidate();
                }
                else
                {
                    int index = node.StateImageIndex >= 0 ? node.StateImageIndex : tree.CheckBoxes ? 1 : 0;
                    item.state = (item.state & ~TVIS_STATEIMAGEMASK) | (uint)index << 12;
                    Marshal.StructureToPtr(item, lParam, false);
                }
            }
            return (IntPtr)1;
        }

        private static readonly System.Reflection.MethodInfo comboEditText = typeof(ComboBox).GetMethod("SetControlText", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance, null, new[] { typeof(string), typeof(bool) }, null);

        /// <summary>A window's text (8-bit, as the caller's string is passed) set as the native control
        /// takes it: a combo box puts it in its edit box without looking it up in its list (not through
        /// its Text, which a derived box may send here again); false for a window not known.</summary>
        [NativeEntry("SetWindowText")]
        private static bool SetWindowText(IntPtr window, IntPtr text)
        {
            Control control = Control.FromHandle(window);
            if (control == null)
                return false;
            string value = Marshal.PtrToStringAnsi(text) ?? "";
            if (control is ComboBox)
                comboEditText.Invoke(control, new object[] { value, false });
            else
                control.Text = value;
            return true;
        }
    }
}
