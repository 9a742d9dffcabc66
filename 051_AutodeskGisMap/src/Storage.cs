using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map
{
  namespace Command
  {
    /// <summary>
    /// Owns one native storage object through m_pStorage. Both constructors are private and leave
    /// the pointer null, so every method here checks it before use.
    /// </summary>
    public partial class Storage : IDisposable
    {
      /// <summary>
      /// Flush all parameters stored in per-session/per-win-user-persist into the registry table.
      /// </summary>
      [return: MarshalAs(UnmanagedType.U1)]
      public unsafe bool FlushRegistryStorage()
      {
        // A null pointer means no native storage or an already released one, and then nothing is
        // flushed.
        if (m_pStorage != null)
          CAcMapCmdStorage.Flush(m_pStorage);

        return false;
      }
  
      #region Implementation
  
      /// <summary>
      /// Copy constructor
      /// </summary>
      private unsafe Storage(Storage src)
      {
        // do nothing
      }
  
      /// <summary>
      /// Default constructor
      /// </summary>
      private unsafe Storage()
      {
        // do nothing
      }
  
      /// <summary>
      /// To release the native storage pointer.
      /// </summary>
      private unsafe void Release()
      {
        if (m_pStorage != null)
        {
          // Free runs before Delete because Free still uses the object that Delete removes from
          // the heap.
          CAcMapCmdStorage.Free(m_pStorage);
  
          // delete from heap
          CAcMapCmdStorage.Delete(m_pStorage);
        }
  
        // Nulling the pointer makes a repeat call skip the native calls instead of freeing the
        // same object twice.
        m_pStorage = null;
      }
  
      /// <summary>
      /// To release the native storage pointer.
      /// </summary>
      private unsafe void ReleaseThis()
      {
        if (m_pStorage != null)
        {
          CAcMapCmdStorage.Free(m_pStorage);
  
          // delete from heap
          CAcMapCmdStorage.Delete(m_pStorage);
        }
  
        m_pStorage = null;
      }
  
      public unsafe void Clear()
      {
        // The enum is cast by number, so Parameter 0, PerDocument 1, PerSession 2 and
        // PerWinUserPersist 3 must keep these values.
        if (m_pStorage != null)
          CAcMapCmdStorage.Clear(m_pStorage, (CAcMapCmdStorage.StorageType)m_type);    

      }

      #region Variables

      /// <summary>
      /// Native storage point
      /// </summary>
      unsafe private CAcMapCmdStorage* m_pStorage;

      /// <summary>
      /// Type of storage
      /// </summary>
      private StorageType m_type;

      #endregion // Variables

      #endregion // Implementation

      #region IDisposable Members

      protected unsafe virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
      {
        if (disposing)
        {
          // Releease native storage
          if (m_pStorage != null)
          {
            CAcMapCmdStorage.Free(m_pStorage);
            // delete from heap
            CAcMapCmdStorage.Delete(m_pStorage);
          }

          m_pStorage = null;
        }
        else
        {
          // Get rid of unmanaged resources...
          ReleaseThis(); 
        }
      }

      public void Dispose()
      {
        Dispose(true);
        // Take yourself off the Finalization queue 
        // to prevent finalization code ever executing
        GC.SuppressFinalize(this);
      }
      #endregion // IDisposable Members

      #region public properties
      /// <summary>
      /// This only selects the scope that Clear empties. Setting it leaves stored settings
      /// unchanged.
      /// </summary>
      public StorageType Type
      {
        get
        {
          return m_type;
        }
        set
        {
          m_type = value;
        }
      }
      #endregion

      #region public enum

      /// <summary>
      /// indicates the available storage types.
      /// </summary>
      public enum StorageType
      {
        /// <summary>
        /// storage type: Parameter
        /// </summary>
        Parameter = 0,
        /// <summary>
        /// indicates the type is <see cref="PerWinUserPersist"/>
        /// </summary>
        PerWinUserPersist = 3,
        /// <summary>
        /// storage type: SessionCommand
        /// </summary>
        PerSession = 2,
        /// <summary>
        /// storage type: DocumentCommand
        /// </summary>
        PerDocument = 1,

      }
      #endregion
    }
  }
}
