/*
 * Wraps a managed string, taken as given or copied from a null-terminated char pointer, so it can
 * be passed where a string is expected. It also holds a native buffer pointer that Dispose
 * releases through NativeMethods.free when it is non-null.
 */
using System;
using System.Runtime.InteropServices;

public class StringGasket : IDisposable
{
    private string m_sString;
    private IntPtr m_psz;

    public unsafe StringGasket(char* psz)
    {
        this.m_psz = new IntPtr(0L);
        // The characters are copied into a new managed string, so the wrapper does not keep the
        // source pointer.
        this.m_sString = new string(psz);
    }

    public unsafe StringGasket(string s)
    {
        this.m_sString = s;
        this.m_psz = new IntPtr(0L);
    }

    public static implicit operator string(StringGasket o)
    {
        return o.m_sString;
    }

    private unsafe void FreeBuffer()
    {
        IntPtr hglobal = this.m_psz;
        void* pointer = hglobal.ToPointer();
        if (pointer != null)
        {
            NativeMethods.free(pointer);
        }
    }

    /// <summary>
    /// The buffer is released only on an explicit Dispose. The disposing=false path does nothing.
    /// </summary>
    protected virtual unsafe void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
        if (disposing)
        {
            IntPtr hglobal = this.m_psz;
            void* pointer = hglobal.ToPointer();
            if (pointer != null)
            {
                NativeMethods.free(pointer);
            }
        }
    }

    public void Dispose()
    {
        this.Dispose(true);
        GC.SuppressFinalize(this);
    }
}
