/*
 * Presents a native collection of MappingAssociation objects as a typed .NET list. The object
 * keeps only the unmanaged handle given to its constructor, and element reads and writes go
 * through the inherited GetItem and SetItem. The non-generic IList members convert their object
 * argument and forward to the typed overloads. CopyTo checks the target array before it copies the
 * elements one by one.
 */
using System;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
    /// <summary>Represents the list of AcDxDataExchangeMgd.im.MappingAssociation objects. </summary>
    public sealed partial class MappingAssociationCollection : OSGeo.FDO.Common.CollectionBase
    {

        // Internal constructor. For internal use only.
        internal MappingAssociationCollection(System.IntPtr unmanaged, bool autoDelete) : base(unmanaged, autoDelete){ }

        // Internal accessor for unmanaged implementation object pointer
        unsafe internal AcDxMappingAssociationCollection* GetImpObj()
        {
            // Reinterprets the stored handle as the native collection type without any check, so
            // the handle must really point to that type.
            return (AcDxMappingAssociationCollection*)UnmanagedObject.ToPointer();
        }

        /// <summary>Gets the contained IDisposable interface (if any).</summary>
        /// <returns>Returns the IDisposable object.</returns>
        unsafe public override System.IntPtr GetDisposableObject()
        {
            // Hands back the same native pointer that GetImpObj yields, as an IntPtr.
            return new System.IntPtr((void*)GetImpObj());
        }

        /// <summary>Returns the AcDxDataExchangeMgd.im.MappingAssociation at the specified index.</summary>
        /// <param name="index">Input the element index (0-based). </param> 
        public MappingAssociation this[int index]
        {
            get { return (MappingAssociation) GetItem(index); }
            set { SetItem(index, value); }
        }

        // non-generic collection implementation
        object System.Collections.IList.this[int index]
        {
            get { return this[index]; }
            // Because of as, a value that is not a MappingAssociation is passed on as null instead
            // of raising InvalidCastException.
            set { this[index] = value as MappingAssociation; }
        }

        int System.Collections.IList.Add(object value)
        {
            return Add(value as MappingAssociation);
        }

        bool System.Collections.IList.Contains(object value)
        {
            return Contains(value as MappingAssociation);
        }

        int System.Collections.IList.IndexOf(object value)
        {
            return IndexOf(value as MappingAssociation);
        }

        void System.Collections.IList.Insert(int index, object value)
        {
            Insert(index, value as MappingAssociation);
        }

        void System.Collections.IList.Remove(object value)
        {
            Remove(value as MappingAssociation);
        }

        public void CopyTo(MappingAssociation[] pArray, int index)
        {
            if (pArray == null)
                throw new System.ArgumentNullException();
            if (index < 0)
                throw new System.ArgumentOutOfRangeException();
            // Example: with Count 3, an array of length 5 and index 2, 3 + 2 = 5 fits and slots 2
            // to 4 are filled; index 3 gives 6 and throws ArgumentException.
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
