// Stand-in for the programs' native modules, managed side: the hosts' implementations of the entries
// that the native stand-ins (native/forwarders.h) forward to. A host marks each implementation with
// [NativeEntry("name")] in a class NativeBridge whose static Register hands them to its libraries.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;

namespace CadHost.Native
{
    /// <summary>
    /// Hands native libraries function pointers to managed implementations. Register scans the
    /// static methods of the given types, and for each NativeEntry name on a method (one method may
    /// carry several) it builds a delegate of the Sig_ type spelled from the method's return and
    /// parameter codes, keeps that delegate, and passes the name and pointer to the library's
    /// registration function. For example, a method taking two uint and returning uint gets
    /// Sig_U_UU, and one taking int and returning short gets Sig_H_I; a type that Code does not
    /// list, such as IntPtr, counts as P. The throwing "missing" handler is handed over first, and
    /// a later call with the same registration function does nothing. A method with no matching
    /// Sig_ type throws MissingMemberException, after the entries before it have already been
    /// handed over.
    /// </summary>
    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public sealed class NativeEntryAttribute : Attribute
    {
        public NativeEntryAttribute(string name) { Name = name; }

        public string Name { get; private set; }
    }

    public static class NativeEntries
    {
        /// <summary>Kept for the life of the process: a native library holds only their pointers.</summary>
        private static readonly List<Delegate> kept = new List<Delegate>();

        private static readonly Sig_V_S missing = name => { throw new EntryPointNotFoundException(name); };

        /// <summary>The libraries (by their registration function) already given their implementations.</summary>
        private static readonly HashSet<MethodInfo> registered = new HashSet<MethodInfo>();

        /// <summary>Hands the library each [NativeEntry] method of the types given (a static method taking
        /// and answering pointers, strings (UTF-16), bools, numbers), and the handler of entries left out; once.</summary>
        public static void Register(Action<string, IntPtr> register, params Type[] implementations)
        {
            lock (kept)
            {
                if (!registered.Add(register.Method)) return;
                kept.Add(missing);
                register("missing", Marshal.GetFunctionPointerForDelegate(missing));
                foreach (MethodInfo method in implementations.SelectMany(t => t.GetMethods(BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic)))
                    foreach (NativeEntryAttribute entry in method.GetCustomAttributes(typeof(NativeEntryAttribute), false))
                    {
                        Delegate function = Delegate.CreateDelegate(SignatureOf(method), method);
                        kept.Add(function);
                        register(entry.Name, Marshal.GetFunctionPointerForDelegate(function));
                    }
            }
        }

        /// <summary>The Sig_ delegate type of a method: its return code, '_', then a code per parameter.</summary>
        private static Type SignatureOf(MethodInfo method)
        {
            string name = "CadHost.Native.Sig_" + Code(method.ReturnParameter) + "_" + string.Concat(method.GetParameters().Select(Code));
            Type type = typeof(NativeEntries).Assembly.GetType(name);
            if (type == null)
                throw new MissingMemberException(method.DeclaringType.FullName + "." + method.Name + ": no " + name);
            return type;
        }

        private static string Code(ParameterInfo parameter)
        {
            Type type = parameter.ParameterType;
            if (type == typeof(string)) return "W";
            if (type == typeof(bool)) return "B";
            if (type == typeof(void)) return "V";
            if (type == typeof(int)) return "I";
            if (type == typeof(uint)) return "U";
            if (type == typeof(long)) return "L";
            if (type == typeof(double)) return "D";
            if (type == typeof(short)) return "H";
            return "P";
        }

        /// <summary>A string as the native module answers one: UTF-16 the caller frees with FreeCoTaskMem.</summary>
        public static IntPtr String(string text)
        {
            return Marshal.StringToCoTaskMemUni(text);
        }
    }

    // The entries' signatures: the letters of the return and the parameters (P pointer, W UTF-16 string,
    // S 8-bit string, B 4-byte bool, I int, U unsigned, L 64-bit, D double, H short, V void).
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate void Sig_V_S([MarshalAs(UnmanagedType.LPStr)] string a0);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate bool Sig_B_();
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate bool Sig_B_P(IntPtr a0);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate bool Sig_B_PP(IntPtr a0, IntPtr a1);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate double Sig_D_L(long a0);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate double Sig_D_P(IntPtr a0);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate short Sig_H_I(int a0);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate short Sig_H_P(IntPtr a0);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate int Sig_I_();
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate int Sig_I_P(IntPtr a0);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate int Sig_I_PP(IntPtr a0, IntPtr a1);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate int Sig_I_PPI(IntPtr a0, IntPtr a1, int a2);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate int Sig_I_PPUUU(IntPtr a0, IntPtr a1, uint a2, uint a3, uint a4);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate long Sig_L_P(IntPtr a0);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate long Sig_L_PP(IntPtr a0, IntPtr a1);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_();
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_I(int a0);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_II(int a0, int a1);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_L(long a0);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_P(IntPtr a0);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_PI(IntPtr a0, int a1);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_PP(IntPtr a0, IntPtr a1);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_PPB(IntPtr a0, IntPtr a1, bool a2);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_PPPB(IntPtr a0, IntPtr a1, IntPtr a2, bool a3);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_PPPP(IntPtr a0, IntPtr a1, IntPtr a2, IntPtr a3);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_PPW(IntPtr a0, IntPtr a1, [MarshalAs(UnmanagedType.LPWStr)] string a2);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_PPWP(IntPtr a0, IntPtr a1, [MarshalAs(UnmanagedType.LPWStr)] string a2, IntPtr a3);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_PPWW(IntPtr a0, IntPtr a1, [MarshalAs(UnmanagedType.LPWStr)] string a2, [MarshalAs(UnmanagedType.LPWStr)] string a3);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_PUPP(IntPtr a0, uint a1, IntPtr a2, IntPtr a3);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_PW(IntPtr a0, [MarshalAs(UnmanagedType.LPWStr)] string a1);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate IntPtr Sig_P_W([MarshalAs(UnmanagedType.LPWStr)] string a0);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate uint Sig_U_UU(uint a0, uint a1);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate void Sig_V_();
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate void Sig_V_P(IntPtr a0);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate void Sig_V_PB(IntPtr a0, bool a1);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate void Sig_V_PP(IntPtr a0, IntPtr a1);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate void Sig_V_PPP(IntPtr a0, IntPtr a1, IntPtr a2);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate void Sig_V_PPPB(IntPtr a0, IntPtr a1, IntPtr a2, bool a3);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate void Sig_V_PPPP(IntPtr a0, IntPtr a1, IntPtr a2, IntPtr a3);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate void Sig_V_PPWWP(IntPtr a0, IntPtr a1, [MarshalAs(UnmanagedType.LPWStr)] string a2, [MarshalAs(UnmanagedType.LPWStr)] string a3, IntPtr a4);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate void Sig_V_PW(IntPtr a0, [MarshalAs(UnmanagedType.LPWStr)] string a1);
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)] public delegate void Sig_V_PPIB(IntPtr a0, IntPtr a1, int a2, bool a3);
}
