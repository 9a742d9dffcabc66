/*
 * Adapts a native MappingClass collection to .NET list access. The wrapper holds the unmanaged
 * handle passed to its constructor, and the typed indexer reads and writes items through the
 * inherited GetItem and SetItem, casting reads to MappingClass. The explicit IList members convert
 * their object argument with as and delegate to the typed methods. CopyTo rejects a null array, a
 * negative index or too little room, and then copies item by item.
 */
using System;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
    /// <summary>Represents the list of AcDxDataExchangeMgd.im.MappingClass objects. </summary>
    public sealed partial class MappingClassCollection : OSGeo.FDO.Common.CollectionBase
    {

        // Internal constructor. For internal use only.
        internal MappingClassCollection(System.IntPtr unmanaged, bool autoDelete) : base(unmanaged, autoDelete){ }

        // Internal accessor for unmanaged implementation object pointer
        unsafe internal AcDxMappingClassCollection* GetImpObj()
        {
            // The stored handle is cast to the native collection type with no check.
            return (AcDxMappingClassCollection*)UnmanagedObject.ToPointer();
        }

        /// <summary>Gets the contained IDisposable interface (if any).</summary>
        /// <returns>Returns the IDisposable object.</returns>
        unsafe public override System.IntPtr GetDisposableObject()
        {
            return new System.IntPtr((void*)GetImpObj());
        }

        /// <summary>Returns the AcDxDataExchangeMgd.im.MappingClass at the specified index.</summary>
        /// <param name="index">Input the element index (0-based). </param> 
        public MappingClass this[int index]
        {
            // Throws InvalidCastException if the stored item is not a MappingClass wrapper.
            get { return (MappingClass) GetItem(index); }
            set { SetItem(index, value); }
        }

        // non-generic collection implementation
        object System.Collections.IList.this[int index]
        {
            get { return this[index]; }
            set { this[index] = value as MappingClass; }
        }

        int System.Collections.IList.Add(object value)
        {
            // A non-MappingClass argument is forwarded as null.
            return Add(value as MappingClass);
        }

        bool System.Collections.IList.Contains(object value)
        {
            return Contains(value as MappingClass);
        }

        int System.Collections.IList.IndexOf(object value)
        {
            return IndexOf(value as MappingClass);
        }

        void System.Collections.IList.Insert(int index, object value)
        {
            Insert(index, value as MappingClass);
        }

        void System.Collections.IList.Remove(object value)
        {
            Remove(value as MappingClass);
        }

        public void CopyTo(MappingClass[] pArray, int index)
        {
            if (pArray == null)
                throw new System.ArgumentNullException();
            if (index < 0)
                throw new System.ArgumentOutOfRangeException();
            // Room check: Count 2, length 4 and index 2 give 4 <= 4, so the copy writes slots 2
            // and 3; index 3 gives 5 and throws.
            if ((pArray.Rank == 1)  && (index < pArray.Length) && ( Count + index <= pArray.Length ) )
            {
                for (int i =0; i < Count; i++)
                {
                    pArray[i+index] = this[i];
                }
            }
            else
                throw new System.ArgumentException();
        }
    }
}
