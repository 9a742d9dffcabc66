/*
 * Copies a managed string into HGlobal memory, as UTF-16 (StringToUni) or ANSI (StringToAnsi), and
 * hands it out as a raw char* or sbyte* through an implicit conversion. The block stays valid
 * until Dispose frees it, or until the finalizer does if Dispose was never called. The wrapper
 * must stay alive for as long as the pointer is in use.
 */
using System;
using System.Runtime.InteropServices;

internal class StringToUni : IDisposable
{
    /// <summary>
    /// Null after Dispose; a null input string also leaves it null, because StringToHGlobalUni
    /// returns IntPtr.Zero for null.
    /// </summary>
    unsafe private void* m_ptr;

    public unsafe StringToUni(String str)
    {
        IntPtr ptr = Marshal.StringToHGlobalUni(str);
        m_ptr = ((IntPtr)ptr).ToPointer();
    }

    // Use C# destructor syntax for finalization code.
    ~StringToUni()
    {
        StringToUni_Managed_Destructor();
    }

    unsafe private void StringToUni_Managed_Destructor()
    {
        IntPtr ptr = new IntPtr(m_ptr);
        Marshal.FreeHGlobal(ptr);
    }

    #region Dispose Logic

    /// <summary>
    /// Returns the stored pointer without copying, so the result dangles once this wrapper is
    /// disposed or finalized.
    /// </summary>
    static public unsafe implicit operator char*(StringToUni str)
    {
        return (char*)str.m_ptr;
    }

    protected virtual unsafe void Dispose(bool disposing)
    {
        if (disposing)
        {
            // free this if called explicitly
            IntPtr ptr = new IntPtr(m_ptr);
            Marshal.FreeHGlobal(ptr);
            // Clearing the field means later conversions yield null rather than a freed address.
            m_ptr = null;
        }
        else
        {
            StringToUni_Managed_Destructor();
        }
    }

    public void Dispose()
    {
        Dispose(true);
        // The block is already freed, so this skips the finalizer's second FreeHGlobal call.
        GC.SuppressFinalize(this);
    }
    #endregion
}

internal class StringToAnsi : IDisposable
{
    unsafe private void* m_ptr;

    public unsafe StringToAnsi(String str)
    {
        IntPtr ptr = Marshal.StringToHGlobalAnsi(str);
        m_ptr = ((IntPtr)ptr).ToPointer();
    }

    // Use C# destructor syntax for finalization code.
    ~StringToAnsi()
    {
        StringToAnsi_Managed_Destructor();
    }

    unsafe private void StringToAnsi_Managed_Destructor()
    {
        IntPtr ptr = new IntPtr(m_ptr);
        Marshal.FreeHGlobal(ptr);
    }

    #region Dispose Logic

    /// <summary>
    /// Points at null-terminated ANSI bytes produced by StringToHGlobalAnsi.
    /// </summary>
    static public unsafe implicit operator sbyte*(StringToAnsi str)
    {
        return (sbyte*)str.m_ptr;
    }

    protected virtual unsafe void Dispose(bool disposing)
    {
        if (disposing)
        {
            // free this if called explicitly
            IntPtr ptr = new IntPtr(m_ptr);
            Marshal.FreeHGlobal(ptr);
            m_ptr = null;
        }
        else
        {
            StringToAnsi_Managed_Destructor();
        }
    }

    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }
    #endregion
}
