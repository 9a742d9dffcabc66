/*
 * Gives a string value and two nested records fixed byte sizes as opaque blocks, with copying and
 * releasing done through raw pointers by Module1 calls.
 */
using System.Runtime.InteropServices;

/// <summary>
/// Size pads the struct to 24 bytes though its one field fills only 8.
/// </summary>
[StructLayout(LayoutKind.Sequential, Size = 24)]
internal struct FdoStringP
{
    private long data;

    /// <summary>
    /// Copy operator.
    /// </summary>
    unsafe public static void CopyFrom(FdoStringP* This, FdoStringP* other)
    {
        Module1.AssignFdoString(This, other);
    }

    /// <summary>
    /// Destructor.
    /// </summary>
    unsafe public static void Release(FdoStringP* This)
    {
        Module1.FreeFdoString(This);
    }

    /// <summary>
    /// Internal descriptor.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 16)]
    internal struct Descriptor
    {
        private long data;
    }

    /// <summary>
    /// Table structure.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 20)]
    internal struct Tab
    {
        private int data;
    }
};
