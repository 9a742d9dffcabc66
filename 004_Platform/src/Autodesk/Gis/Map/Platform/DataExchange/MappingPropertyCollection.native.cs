/*
 * Exposes a native collection of MappingProperty objects through a typed indexer and the
 * non-generic IList interface. The wrapper stores only its unmanaged handle, and element access
 * goes through the inherited GetItem and SetItem, with reads cast to MappingProperty. The IList
 * members convert their object arguments with as before they delegate to the typed overloads.
 * CopyTo validates the destination and then copies each item into consecutive slots starting at
 * index.
 */
using System;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
    /// <summary>Represents the list of AcDxDataExchangeMgd.im.MappingProperty objects. </summary>
    public sealed partial class MappingPropertyCollection : OSGeo.FDO.Common.CollectionBase
    {

        // Internal constructor. For internal use only.
        internal MappingPropertyCollection(System.IntPtr unmanaged, bool autoDelete) : base(unmanaged, autoDelete){ }

        // Internal accessor for unmanaged implementation object pointer
        unsafe internal AcDxMappingPropertyCollection* GetImpObj()
        {
            // Casts the handle to the native collection type without checking it.
            return (AcDxMappingPropertyCollection*)UnmanagedObject.ToPointer();
        }

        /// <summary>Gets the contained IDisposable interface (if any).</summary>
        /// <returns>Returns the IDisposable object.</returns>
        unsafe public override System.IntPtr GetDisposableObject()
        {
            // The returned pointer is the same one GetImpObj produces.
            return new System.IntPtr((void*)GetImpObj());
        }

        /// <summary>Returns the AcDxDataExchangeMgd.im.MappingProperty at the specified index.</summary>
        /// <param name="index">Input the element index (0-based). </param> 
        public MappingProperty this[int index]
        {
            get { return (MappingProperty) GetItem(index); }
            set { SetItem(index, value); }
        }

        // non-generic collection implementation
        object System.Collections.IList.this[int index]
        {
            get { return this[index]; }
            // Any value that is not a MappingProperty is handed to the typed setter as null.
            set { this[index] = value as MappingProperty; }
        }

        int System.Collections.IList.Add(object value)
        {
            return Add(value as MappingProperty);
        }

        bool System.Collections.IList.Contains(object value)
        {
            return Contains(value as MappingProperty);
        }

        int System.Collections.IList.IndexOf(object value)
        {
            return IndexOf(value as MappingProperty);
        }

        void System.Collections.IList.Insert(int index, object value)
        {
            Insert(index, value as MappingProperty);
        }

        void System.Collections.IList.Remove(object value)
        {
            Remove(value as MappingProperty);
        }

        public void CopyTo(MappingProperty[] pArray, int index)
        {
            if (pArray == null)
                throw new System.ArgumentNullException();
            if (index < 0)
                throw new System.ArgumentOutOfRangeException();
            // With Count 4, length 6 and index 2, 4 + 2 = 6 is allowed and slots 2 to 5 are
            // written; index 6 fails because it must be below Length.
            if ((pArray.Rank == 1)  && (index < pArray.Length) && ( Count + index <= pArray.Length ) )
            {
                for (int i =0; i < Count; i++)
                {
                    // Each pass reads this[i], so every element comes through GetItem and the
                    // typed cast.
                    pArray[i+index] = this[i];
                }
            }
            else
                throw new System.ArgumentException();
        }
    }
}
