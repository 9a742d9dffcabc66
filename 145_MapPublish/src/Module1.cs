/*
 * Low-level helpers for map publishing that work on native memory through raw pointers, mostly by
 * reading or writing the first 64-bit slot of a struct. String helpers copy a managed string to
 * unmanaged UTF-16 memory, expose the characters, and release them, in that order. A recurring
 * construct pattern allocates an 8-byte block, writes the owner's address into it as a
 * back-pointer, and stores the block's address in the owner's first slot; the matching Release
 * method deletes whatever address sits in that slot. Status helpers turn a nonzero error status or
 * a failed pointer check into an exception with a localized message, while the open helpers
 * forward to acdbOpenAcDbObject and return the status unchecked. The remaining methods forward to
 * other helpers, return tag values, or return fixed size limits.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map.MapPublish;
using std;

internal partial class Module1
{
    /// <summary>
    /// Stores in the first 8 bytes of self the address of an unmanaged UTF-16 copy of str and
    /// returns self; the slot is zeroed first, so a null str leaves it at 0. Self owns the copy
    /// until FreeNativeString releases it, so call FreeNativeString exactly once, after the last
    /// use of GetNativeChars.
    /// </summary>
    internal static unsafe StringToCIF* AllocNativeString(StringToCIF* self, string str)
    {
        *(long*)self = 0L;
        if (str != null)
        {
            char* hglobalUni;
            // StringToHGlobalUni appends a terminating zero char, so "ab" takes 6 bytes and
            // readers of GetNativeChars can stop at the zero.
            IntPtr p = Marshal.StringToHGlobalUni(str);
            hglobalUni = (char*)p.ToPointer();
            *(long*)self = (long)hglobalUni;
        }
        return self;
    }

    /// <summary>
    /// Frees the buffer recorded by AllocNativeString; when the slot holds 0 because str was null,
    /// FreeHGlobal does nothing. The slot keeps the old address afterwards, so neither call this
    /// again nor read the characters after it.
    /// </summary>
    internal static unsafe void FreeNativeString(StringToCIF* self)
    {
        IntPtr global = new IntPtr(*(long*)self);
        Marshal.FreeHGlobal(global);
    }

    /// <summary>
    /// Returns the stored address as a char pointer, or null when the stored string was null.
    /// </summary>
    internal static unsafe char* GetNativeChars(StringToCIF* self)
    {
        return (char*)*(long*)self;
    }

	/// <summary>
	/// Deletes the block whose address InitBgAux stored in the first slot of self.
	/// </summary>
	internal static unsafe void ReleaseBgBuffer(bg* self)
	{
        delete((void*)*(long*)self);
	}

        /// <summary>
        /// Assignment copies nothing: other is not read and self is returned for chaining.
        /// </summary>
        [SpecialName]
	internal static unsafe bd* AssignAllocator(bd* self, bd* other)
	{
        return self;
	}

	internal static unsafe bg* InitBgAux(bg* self, bd* _Al)
	{
        void* memory = @new(8UL);
        _Aux_cont* aux;
        _Aux_cont* pending = (_Aux_cont*)memory;
        bool constructed = false;
        try
        {
            if (memory != null)
            {
                *(long*)memory = (long)self;
                aux = (_Aux_cont*)memory;
            }
            else
            {
                aux = null;
            }
            constructed = true;
        }
        finally
        {
            // The constructed flag is set only after the store, so the two-argument delete runs
            // only if the body is left early; that overload, defined below, releases nothing.
            if (!constructed)
            {
                delete((void*)pending, memory);
            }
        }
        *(long*)self = (long)aux;
        return self;
	}

	internal static unsafe void ReleaseBhBuffer(bh* self)
	{
        delete((void*)*(long*)self);
	}

	/// <summary>
	/// Frees the block at _Ptr with one delete; count is not used, so the whole array goes in one
	/// call.
	/// </summary>
	internal static unsafe void DeallocateNodes(bd* self, bi* _Ptr, ulong count)
	{
        delete((void*)_Ptr);
	}

	/// <summary>
	/// Fixed limit, independent of self; GetAllocMaxSize returns the same value.
	/// </summary>
	internal static unsafe ulong GetBcMaxSize(bc* self)
	{
        return 461168601842738790UL;
	}

	/// <summary>
	/// Same construct steps as InitBgAux for a bh owner; ReleaseBhBuffer deletes the block stored
	/// here.
	/// </summary>
	internal static unsafe bh* InitBhAux(bh* self, bd* _Al)
	{
        void* memory = @new(8UL);
        _Aux_cont* aux;
        _Aux_cont* pending = (_Aux_cont*)memory;
        bool constructed = false;
        try
        {
            if (memory != null)
            {
                *(long*)memory = (long)self;
                aux = (_Aux_cont*)memory;
            }
            else
            {
                aux = null;
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                delete((void*)pending, memory);
            }
        }
        *(long*)self = (long)aux;
        return self;
	}

	/// <summary>
	/// Clears the first 8-byte slot and returns self, so the call can be chained into further
	/// setup.
	/// </summary>
	internal static unsafe bj* ResetBj(bj* self)
	{
        *(long*)self = 0L;
        return self;
	}

	internal static unsafe bk* ResetBk(bk* self)
	{
        *(long*)self = 0L;
        return self;
	}

	/// <summary>
	/// Same constant as GetBcMaxSize; self is not read.
	/// </summary>
	internal static unsafe ulong GetAllocMaxSize(bd* self)
	{
        return 461168601842738790UL;
	}

	internal static unsafe bl* AssignBlAllocator(bl* self, bd* other)
	{
        return self;
	}

	/// <summary>
	/// Arguments are not read; the result is a default tag value that carries no data.
	/// </summary>
	internal static unsafe _Nonscalar_ptr_iterator_tag IteratorTagFor(bi** first, bi** second)
	{
        _Nonscalar_ptr_iterator_tag tag = default(_Nonscalar_ptr_iterator_tag);
        return tag;
	}

	/// <summary>
	/// Hands _Ptr to gbq; self is not read and no memory is released here.
	/// </summary>
	internal static unsafe void DestroyNode(bd* self, bi* _Ptr)
	{
        gbq(_Ptr);
	}

	internal static unsafe _Nonscalar_ptr_iterator_tag IteratorTagOf(ba* self, bi** iterator)
	{
        _Nonscalar_ptr_iterator_tag tag = default(_Nonscalar_ptr_iterator_tag);
        return tag;
	}

	/// <summary>
	/// Same as DestroyNode, without the allocator argument.
	/// </summary>
	internal static unsafe void DestroyElement(bi* _Ptr)
	{
        gbq(_Ptr);
	}

	/// <summary>
	/// Runs gbq on self, then frees self's memory only when bit 0 of flags is set; flags 1 or 3
	/// free it, flags 0 or 2 do not. The address is returned in both cases, but after a freeing
	/// call it must not be dereferenced.
	/// </summary>
	internal static unsafe void* DeleteNodeWithFlag(bi* self, uint flags)
	{
        gbq(self);
        if ((flags & 1U) != 0U)
        {
            delete((void*)self);
        }
        return (void*)self;
	}

	/// <summary>
	/// Builds *_Ptr from _Val through gbo when _Ptr is non-null; a null _Ptr is skipped and nothing
	/// is built. Self is not read, and ConstructAt below does the same without a self argument.
	/// </summary>
	internal static unsafe void ConstructNode(bd* self, bi* _Ptr, bi* _Val)
	{
        bi* target;
        void* memory = (void*)_Ptr;
        target = _Ptr;
        bool constructed = false;
        try
        {
            if (_Ptr != null)
            {
                gbo(_Ptr, _Val);
            }
            constructed = true;
        }
        finally
        {
            // The placement delete runs only if gbo threw; since that overload is empty, nothing
            // gbo did is undone.
            if (!constructed)
            {
                delete((void*)target, memory);
            }
        }
	}

	internal static unsafe void ConstructAt(bi* _Ptr, bi* _Val)
	{
        bi* target;
        void* memory = (void*)_Ptr;
        target = _Ptr;
        bool constructed = false;
        try
        {
            if (_Ptr != null)
            {
                gbo(_Ptr, _Val);
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                delete((void*)target, memory);
            }
        }
	}

	/// <summary>
	/// Zeroes the first slot, so IteratorHasTarget reports false until BindIteratorContainer is
	/// called.
	/// </summary>
	internal static unsafe _Iterator_base_aux* ResetIteratorBase(_Iterator_base_aux* self)
	{
        *(long*)self = 0L;
        return self;
	}

	/// <summary>
	/// Copies the value held in the container's first slot, not the container's address;
	/// BindAuxContainer, by contrast, stores the address itself.
	/// </summary>
	internal static unsafe void BindIteratorContainer(_Iterator_base_aux* self, _Container_base_aux* _Pcont)
	{
        *(long*)self = *(long*)_Pcont;
	}

	/// <summary>
	/// Stores the container's address in self's first slot; GetAuxContainer reads it back.
	/// </summary>
	internal static unsafe _Aux_cont* BindAuxContainer(_Aux_cont* self, _Container_base_aux* _Pcont)
	{
        *(long*)self = (long)_Pcont;
        return self;
	}

	internal static unsafe void delete(void* memory, void* place)
	{
	}

	/// <summary>
	/// Placement new: returns _Where unchanged and ignores size, so no memory is allocated.
	/// </summary>
	internal static unsafe void* @new(ulong size, void* _Where)
	{
        return _Where;
	}

	internal static unsafe _Container_base_aux* ContainerSelf(_Container_base_aux* self)
	{
        return self;
	}

	/// <summary>
	/// Frees _Ptr in one delete; count is not used.
	/// </summary>
	internal static unsafe void DeallocateAuxCont(bl* self, _Aux_cont* _Ptr, ulong count)
	{
        delete((void*)_Ptr);
	}

	internal static unsafe void ResetContainerBase(_Container_base_aux* self)
	{
	}

        /// <summary>
        /// Forwards to egy with both dictionaries reinterpreted as ek pointers and returns self, so
        /// assignments can chain as in a = b = c.
        /// </summary>
        [SpecialName]
	internal static unsafe AcMapMgpNameDictionary* AssignNameDictionary(AcMapMgpNameDictionary* self, AcMapMgpNameDictionary* other)
	{
        egy((ek*)self, (ek*)other);
        return self;
	}

	/// <summary>
	/// Same shape as the assignment above but forwards to eha; self is returned for chaining.
	/// </summary>
	internal static unsafe AcMapMgpNameDictionary* SwapNameDictionary(AcMapMgpNameDictionary* self, AcMapMgpNameDictionary* other)
	{
        eha((ek*)self, (ek*)other);
        return self;
	}

        /// <summary>
        /// Same forwarding to egy as AssignNameDictionary, for an em value.
        /// </summary>
        [SpecialName]
	internal static unsafe em* AssignEm(em* self, em* other)
	{
        egy((ek*)self, (ek*)other);
        return self;
	}

	internal static unsafe em* SwapEm(em* self, em* other)
	{
        eha((ek*)self, (ek*)other);
        return self;
	}

	/// <summary>
	/// Reinterprets the dictionary as em and hands it to egn, so both types are read through the
	/// same layout.
	/// </summary>
	internal static unsafe void ClearNameDictionary(AcMapMgpNameDictionary* self)
	{
        egn((em*)self);
	}

	/// <summary>
	/// Deletes whatever address self's first slot holds; ReleaseEy, ReleaseEz, ReleaseFa and
	/// ReleaseFb below do the same for their types.
	/// </summary>
	internal static unsafe void ReleaseEx(ex* self)
	{
        delete((void*)*(long*)self);
	}

	internal static unsafe void ReleaseEy(ey* self)
	{
        delete((void*)*(long*)self);
	}

	internal static unsafe void ReleaseEz(ez* self)
	{
        delete((void*)*(long*)self);
	}

	internal static unsafe void ReleaseFa(fa* self)
	{
        delete((void*)*(long*)self);
	}

	/// <summary>
	/// The result comes entirely from gbw on the two nodes; self is not read.
	/// </summary>
	internal static unsafe bool CompareIterators(el* self, bi* _Left, bi* _Right)
	{
        return gbw(_Left, _Right);
	}

	/// <summary>
	/// Reinterprets a node pointer as a pointer to a node pointer, so reading through it yields the
	/// node's first 8 bytes.
	/// </summary>
	internal static unsafe ez._Node** NodePointerCast(ez._Node* _Pnode)
	{
        return (ez._Node**)_Pnode;
	}

	/// <summary>
	/// Returns the caller-supplied result unchanged; nothing is copied from self.
	/// </summary>
	internal static unsafe NativeCompareKey* GetEqAllocator(ek* self, NativeCompareKey* result)
	{
        return result;
	}

	internal static unsafe el* GetElAllocator(ek* self, el* result)
	{
        return result;
	}

	/// <summary>
	/// Reinterprets the value pointer as bi without any conversion, so reads through the result
	/// treat eo memory as bi.
	/// </summary>
	internal static unsafe bi* ValueAsIterator(eo* _Val)
	{
        return (bi*)_Val;
	}

	internal static unsafe void ReleaseFb(fb* self)
	{
        delete((void*)*(long*)self);
	}

	internal static unsafe NativeCompareKey* AllocatorSelfEq(NativeCompareKey* self)
	{
        return self;
	}

        [SpecialName]
	internal static unsafe NativeCompareKey* AssignEqAllocator(NativeCompareKey* self, NativeCompareKey* other)
	{
        return self;
	}

	/// <summary>
	/// Moves the iterator through ejn, reusing the const-iterator routine on the same memory, and
	/// returns self for chaining.
	/// </summary>
	internal static unsafe ek.iterator* AdvanceIterator(ek.iterator* self)
	{
        ejn((ek.const_iterator*)self);
        return self;
	}

	/// <summary>
	/// Same as AdvanceIterator, but moves with ejm.
	/// </summary>
	internal static unsafe ek.iterator* RetreatIterator(ek.iterator* self)
	{
        ejm((ek.const_iterator*)self);
        return self;
	}

	internal static unsafe fc* ResetFc(fc* self)
	{
        *(long*)self = 0L;
        return self;
	}

	internal static unsafe fd* ResetFd(fd* self)
	{
        *(long*)self = 0L;
        return self;
	}

	/// <summary>
	/// Fixed limit independent of self; GetNodeMaxCount returns the same value.
	/// </summary>
	internal static unsafe ulong GetMaxNodeCount(ek* self)
	{
        return 230584300921369395UL;
	}

	internal static unsafe void DeallocateNode(fe* self, ez._Node* _Ptr, ulong count)
	{
        delete((void*)_Ptr);
	}

	internal static unsafe void DestroyNodePointer(ff* self, ez._Node** _Ptr)
	{
	}

	internal static unsafe ek.const_iterator* AdvanceConstIterator(ek.const_iterator* self)
	{
        ejn(self);
        return self;
	}

	internal static unsafe ek.const_iterator* RetreatConstIterator(ek.const_iterator* self)
	{
        ejm(self);
        return self;
	}

	internal static unsafe ez* ConstructNodeList(ez* self, el* _Parg, NativeCompareKey* _Al)
	{
        void* memory;
        _Aux_cont* aux;
        _Aux_cont* pending;
        memory = @new(8UL);
        pending = (_Aux_cont*)memory;
        bool constructed = false;
        try
        {
            if (memory != null)
            {
                *(long*)memory = (long)self;
                aux = (_Aux_cont*)memory;
            }
            else
            {
                aux = null;
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                delete((void*)pending, memory);
            }
        }
        *(long*)self = (long)aux;
        return self;
	}

	internal static unsafe ulong GetNodeMaxCount(NativeCompareKey* self)
	{
        return 230584300921369395UL;
	}

	/// <summary>
	/// Copies the 8-byte node pointer from *_Val into *_Ptr; a null _Ptr skips the copy, and _Val
	/// is read only when _Ptr is non-null. CopyNodePointer below does the same without self.
	/// </summary>
	internal static unsafe void AssignNodePointer(ff* self, ez._Node** _Ptr, ez._Node** _Val)
	{
        if (_Ptr != null)
        {
            *(long*)_Ptr = *(long*)_Val;
        }
	}

	/// <summary>
	/// Same construct steps as InitBgAux; _Parg, passed by value, and _Al are not read. ReleaseFa
	/// deletes the block stored here.
	/// </summary>
	internal static unsafe fa* ConstructFa(fa* self, el _Parg, NativeCompareKey* _Al)
	{
        void* memory = @new(8UL);
        _Aux_cont* aux;
        _Aux_cont* pending = (_Aux_cont*)memory;
        bool constructed = false;
        try
        {
            if (memory != null)
            {
                *(long*)memory = (long)self;
                aux = (_Aux_cont*)memory;
            }
            else
            {
                aux = null;
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                delete((void*)pending, memory);
            }
        }
        *(long*)self = (long)aux;
        return self;
	}

	/// <summary>
	/// Same construct steps; ReleaseFb deletes the block stored here.
	/// </summary>
	internal static unsafe fb* ConstructFb(fb* self, NativeCompareKey* _Al)
	{
        void* memory = @new(8UL);
        _Aux_cont* aux;
        _Aux_cont* pending = (_Aux_cont*)memory;
        bool constructed = false;
        try
        {
            if (memory != null)
            {
                *(long*)memory = (long)self;
                aux = (_Aux_cont*)memory;
            }
            else
            {
                aux = null;
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                delete((void*)pending, memory);
            }
        }
        *(long*)self = (long)aux;
        return self;
	}

	internal static unsafe ff* GetFfAllocator(ff* self, NativeCompareKey* other)
	{
        return self;
	}

	internal static unsafe void ResetNodePointer(ez._Node** _Ptr)
	{
	}

	internal static unsafe fe* GetFeAllocator(fe* self, NativeCompareKey* other)
	{
        return self;
	}

	internal static unsafe void CopyNodePointer(ez._Node** _Ptr, ez._Node** _Val)
	{
        if (_Ptr != null)
        {
            *(long*)_Ptr = *(long*)_Val;
        }
	}

	internal static unsafe bl* GetBlAllocator(bl* self, NativeCompareKey* other)
	{
        return self;
	}

	/// <summary>
	/// Reads back the address stored by BindAuxContainer; on a block built by InitBgAux and the
	/// similar constructors, this yields the owner that wrote itself there.
	/// </summary>
	internal static unsafe _Container_base_aux* GetAuxContainer(_Aux_cont* self)
	{
        return (_Container_base_aux*)*(long*)self;
	}

	/// <summary>
	/// Swaps two bytes through a temporary; equal addresses return without writing.
	/// </summary>
	internal static unsafe void SwapBytes(sbyte* _Left, sbyte* _Right)
	{
        if (_Left != _Right)
        {
            sbyte num = *_Left;
            *_Left = *_Right;
            *_Right = num;
        }
	}

	/// <summary>
	/// Two iterators compare equal when their first slots hold the same value, so iterators bound
	/// to the same container through BindIteratorContainer match.
	/// </summary>
	internal static unsafe bool IteratorsEqual(_Iterator_base_aux* self, _Iterator_base_aux* _Other)
	{
        return *(long*)self == *(long*)_Other;
	}

	/// <summary>
	/// True once the first slot is nonzero, and false after ResetIteratorBase.
	/// </summary>
	internal static unsafe bool IteratorHasTarget(_Iterator_base_aux* self)
	{
        return *(long*)self != 0L;
	}

	internal static unsafe void AcceptVisitor(AcMapMgpResource* self, AcMapMgpVisitor* pVisitor)
	{
	}

	/// <summary>
	/// Returns -1 cast to ResourceType whatever self holds; GetResourceData likewise returns null.
	/// </summary>
	internal static unsafe ResourceType GetResourceType(AcMapMgpResource* self)
	{
        return (ResourceType)(-1);
	}

	internal static unsafe void* GetResourceData(AcMapMgpResource* self)
	{
        return null;
	}

	internal static unsafe void ReleaseFk(fk* self)
	{
        delete((void*)*(long*)self);
	}

	internal static unsafe void ReleaseFl(fl* self)
	{
        delete((void*)*(long*)self);
	}

	internal static unsafe fm* ResetFm(fm* self)
	{
        *(long*)self = 0L;
        return self;
	}

	internal static unsafe fn* ResetFn(fn* self)
	{
        *(long*)self = 0L;
        return self;
	}

	internal static unsafe void UninitializedFillResources(fh* self, AcMapMgpResource** _First, AcMapMgpResource** _Last)
	{
	}

	/// <summary>
	/// Frees the pointer array in one delete; count is not used, and the resources the array points
	/// to are not released here.
	/// </summary>
	internal static unsafe void DeallocateResources(NativeFormatOps* self, AcMapMgpResource** _Ptr, ulong count)
	{
        delete((void*)_Ptr);
	}

	internal static unsafe void DestroyResources(AcMapMgpResource** _First, AcMapMgpResource** _Last, NativeFormatOps* _Al)
	{
	}

	internal static unsafe _Scalar_ptr_iterator_tag ScalarIteratorTagFor(AcMapMgpResource*** first, AcMapMgpResource*** second)
	{
        _Scalar_ptr_iterator_tag tag = default(_Scalar_ptr_iterator_tag);
        return tag;
	}

	internal static unsafe void DestroyResourcesTagged(AcMapMgpResource** _First, AcMapMgpResource** _Last, NativeFormatOps* _Al, _Scalar_ptr_iterator_tag tag)
	{
	}

	/// <summary>
	/// A status counts as success only when its 32-bit value is 0; any other value, negative or
	/// positive, is a failure.
	/// </summary>
	internal static unsafe bool IsErrorOk(Quadator.ErrorStatus* self)
	{
        return *(int*)self == 0;
	}

    /// <summary>
    /// True only for values strictly inside one millionth of zero: 0.0000005 and -0.0000009 give
    /// true, while 0.000001 itself gives false. NaN gives false because both comparisons fail.
    /// </summary>
    internal static bool fuzzyZero(double num)
    {
        bool flag;
        if (num < 0.000001 && num > -0.000001)
        {
            flag = true;
        }
        else
        {
            flag = false;
        }
        return flag;
    }

	/// <summary>
	/// Reads the first slot of the dimension data as the dimension pointer.
	/// </summary>
	internal static unsafe AcDbDimension* GetDimensionHandle(AcDbDimData* self)
	{
        return (AcDbDimension*)*(long*)self;
	}

	/// <summary>
	/// Runs gbq on the item reinterpreted as bi; no memory is freed.
	/// </summary>
	internal static unsafe void DestroyMapItem(MapMgpItem* self)
	{
        gbq((bi*)self);
	}

	/// <summary>
	/// Reads the plot engine pointer from the first slot of the Publish object.
	/// </summary>
	internal static unsafe AcPlPlotEngine* GetPlotEngine(Publish* self)
	{
        return (AcPlPlotEngine*)*(long*)self;
	}

	/// <summary>
	/// Stores the settings pointer in the first slot and returns self; GetPlotSettings and
	/// GetPlotSettingsValue read it back unchanged.
	/// </summary>
	internal static unsafe gm* SetPlotSettings(gm* self, AcDbPlotSettings* _Ptr)
	{
        *(long*)self = (long)_Ptr;
        return self;
	}

	internal static unsafe AcDbPlotSettings* GetPlotSettings(gm* self)
	{
        return (AcDbPlotSettings*)*(long*)self;
	}

	internal static unsafe AcDbPlotSettings* GetPlotSettingsValue(gm* self)
	{
        return (AcDbPlotSettings*)*(long*)self;
	}

	internal static unsafe void ReleaseGq(gq* self)
	{
        delete((void*)*(long*)self);
	}

	internal static unsafe void ReleaseGu(gu* self)
	{
        delete((void*)*(long*)self);
	}

	internal static unsafe bd* AllocatorIdentity(bd* self)
	{
        return self;
	}

	/// <summary>
	/// Same construct steps as InitBgAux; ReleaseFk deletes the block stored here.
	/// </summary>
	internal static unsafe fk* ConstructFk(fk* self, NativeFormatOps* _Al)
	{
        void* memory = @new(8UL);
        _Aux_cont* aux;
        _Aux_cont* pending = (_Aux_cont*)memory;
        bool constructed = false;
        try
        {
            if (memory != null)
            {
                *(long*)memory = (long)self;
                aux = (_Aux_cont*)memory;
            }
            else
            {
                aux = null;
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                delete((void*)pending, memory);
            }
        }
        *(long*)self = (long)aux;
        return self;
	}

	internal static unsafe NativeFormatOps* GetFoAllocator(NativeFormatOps* self)
	{
        return self;
	}

        [SpecialName]
	internal static unsafe NativeFormatOps* AssignFoAllocator(NativeFormatOps* self, NativeFormatOps* other)
	{
        return self;
	}

	/// <summary>
	/// Same construct steps, with a NativeGuardNode argument that is not read; ReleaseGq deletes
	/// the block.
	/// </summary>
	internal static unsafe gq* ConstructGq(gq* self, NativeGuardNode* _Al)
	{
        void* memory = @new(8UL);
        _Aux_cont* aux;
        _Aux_cont* pending = (_Aux_cont*)memory;
        bool constructed = false;
        try
        {
            if (memory != null)
            {
                *(long*)memory = (long)self;
                aux = (_Aux_cont*)memory;
            }
            else
            {
                aux = null;
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                delete((void*)pending, memory);
            }
        }
        *(long*)self = (long)aux;
        return self;
	}

	internal static unsafe void ReleaseGv(gv* self)
	{
        delete((void*)*(long*)self);
	}

	internal static unsafe NativeGuardNode* GetGnAllocator(NativeGuardNode* self)
	{
        return self;
	}

        [SpecialName]
	internal static unsafe NativeGuardNode* AssignGnAllocator(NativeGuardNode* self, NativeGuardNode* other)
	{
        return self;
	}

	/// <summary>
	/// Same construct steps; ReleaseGu deletes the block.
	/// </summary>
	internal static unsafe gu* ConstructGu(gu* self, NativeGroupRef* _Al)
	{
        void* memory = @new(8UL);
        _Aux_cont* aux;
        _Aux_cont* pending = (_Aux_cont*)memory;
        bool constructed = false;
        try
        {
            if (memory != null)
            {
                *(long*)memory = (long)self;
                aux = (_Aux_cont*)memory;
            }
            else
            {
                aux = null;
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                delete((void*)pending, memory);
            }
        }
        *(long*)self = (long)aux;
        return self;
	}

	internal static unsafe void ReleaseGw(gw* self)
	{
        delete((void*)*(long*)self);
	}

	internal static unsafe NativeGroupRef* GetGrAllocator(NativeGroupRef* self)
	{
        return self;
	}

        [SpecialName]
	internal static unsafe NativeGroupRef* AssignGrAllocator(NativeGroupRef* self, NativeGroupRef* other)
	{
        return self;
	}

	internal static unsafe gx* ResetGx(gx* self)
	{
        *(long*)self = 0L;
        return self;
	}

	internal static unsafe gy* ResetGy(gy* self)
	{
        *(long*)self = 0L;
        return self;
	}

	/// <summary>
	/// GetGkMaxSize, GetFoMaxSize and GetGrMaxSize return this same constant.
	/// </summary>
	internal static unsafe ulong GetFhMaxSize(fh* self)
	{
        return 2305843009213693951UL;
	}

	/// <summary>
	/// Same construct steps; ReleaseFl deletes the block.
	/// </summary>
	internal static unsafe fl* ConstructFl(fl* self, NativeFormatOps* _Al)
	{
        void* memory = @new(8UL);
        _Aux_cont* aux;
        _Aux_cont* pending = (_Aux_cont*)memory;
        bool constructed = false;
        try
        {
            if (memory != null)
            {
                *(long*)memory = (long)self;
                aux = (_Aux_cont*)memory;
            }
            else
            {
                aux = null;
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                delete((void*)pending, memory);
            }
        }
        *(long*)self = (long)aux;
        return self;
	}

	/// <summary>
	/// Same constant as GetGnMaxSize.
	/// </summary>
	internal static unsafe ulong GetFvMaxSize(fv* self)
	{
        return 384307168202282325UL;
	}

	/// <summary>
	/// Same construct steps; ReleaseGv deletes the block.
	/// </summary>
	internal static unsafe gv* ConstructGv(gv* self, NativeGuardNode* _Al)
	{
        void* memory = @new(8UL);
        _Aux_cont* aux;
        _Aux_cont* pending = (_Aux_cont*)memory;
        bool constructed = false;
        try
        {
            if (memory != null)
            {
                *(long*)memory = (long)self;
                aux = (_Aux_cont*)memory;
            }
            else
            {
                aux = null;
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                delete((void*)pending, memory);
            }
        }
        *(long*)self = (long)aux;
        return self;
	}

	/// <summary>
	/// Frees the item array in one delete; count is not used and no per-item cleanup runs here,
	/// since DestroyMapItem does that.
	/// </summary>
	internal static unsafe void DeallocateMapItems(NativeGuardNode* self, MapMgpItem* _Ptr, ulong count)
	{
        delete((void*)_Ptr);
	}

	/// <summary>
	/// Shifts self in place through etm, treating gh as fs, and returns self so it can be used like
	/// a compound assignment.
	/// </summary>
	internal static unsafe gh* OffsetGh(gh* self, long _Off)
	{
        etm((fs*)self, _Off);
        return self;
	}

	internal static unsafe ulong GetGkMaxSize(gk* self)
	{
        return 2305843009213693951UL;
	}

	internal static unsafe void FillGk(gk* self, long* _First, long* _Last)
	{
	}

	/// <summary>
	/// Same construct steps; ReleaseGw deletes the block.
	/// </summary>
	internal static unsafe gw* ConstructGw(gw* self, NativeGroupRef* _Al)
	{
        void* memory = @new(8UL);
        _Aux_cont* aux;
        _Aux_cont* pending = (_Aux_cont*)memory;
        bool constructed = false;
        try
        {
            if (memory != null)
            {
                *(long*)memory = (long)self;
                aux = (_Aux_cont*)memory;
            }
            else
            {
                aux = null;
            }
            constructed = true;
        }
        finally
        {
            if (!constructed)
            {
                delete((void*)pending, memory);
            }
        }
        *(long*)self = (long)aux;
        return self;
	}

	/// <summary>
	/// Frees the long array in one delete; count is not used.
	/// </summary>
	internal static unsafe void DeallocateLongs(NativeGroupRef* self, long* _Ptr, ulong count)
	{
        delete((void*)_Ptr);
	}

	internal static unsafe gz* ResetGz(gz* self)
	{
        *(long*)self = 0L;
        return self;
	}

	internal static unsafe ha* ResetHa(ha* self)
	{
        *(long*)self = 0L;
        return self;
	}

	internal static unsafe ulong GetFoMaxSize(NativeFormatOps* self)
	{
        return 2305843009213693951UL;
	}

	/// <summary>
	/// Same as OffsetGh, through etp with fi treated as fj.
	/// </summary>
	internal static unsafe fi* OffsetFi(fi* self, long _Off)
	{
        etp((fj*)self, _Off);
        return self;
	}

	/// <summary>
	/// Same as OffsetGh, through etq with gf treated as ba.
	/// </summary>
	internal static unsafe gf* OffsetGf(gf* self, long _Off)
	{
        etq((ba*)self, _Off);
        return self;
	}

	internal static unsafe ulong GetGnMaxSize(NativeGuardNode* self)
	{
        return 384307168202282325UL;
	}

	internal static unsafe ulong GetGrMaxSize(NativeGroupRef* self)
	{
        return 2305843009213693951UL;
	}

	/// <summary>
	/// Same as OffsetGh, through etr with gl treated as ft.
	/// </summary>
	internal static unsafe gl* OffsetGl(gl* self, long _Off)
	{
        etr((ft*)self, _Off);
        return self;
	}

	/// <summary>
	/// Throws for any nonzero status with the same localized text for every code, so the numeric
	/// status does not reach the exception.
	/// </summary>
	internal static unsafe void ThrowIfFailed(Quadator.ErrorStatus* self)
	{
        if (*(int*)self != 0)
        {
            throw new System.Exception(LocalizedStrings.GetString("ErrorMessage.MapPublishUnknownError"));
        }
	}

	/// <summary>
	/// Calls evy on the string pointer stored at self and throws the same localized error when evy
	/// returns false.
	/// </summary>
	internal static unsafe void ThrowIfNullString(char** self)
	{
        if (!evy(*self))
        {
            throw new System.Exception(LocalizedStrings.GetString("ErrorMessage.MapPublishUnknownError"));
        }
	}

	/// <summary>
	/// Same check as ThrowIfNullString, using evz on the settings pointer.
	/// </summary>
	internal static unsafe void ThrowIfNullPlotSettings(AcDbPlotSettings** self)
	{
        if (!evz(*self))
        {
            throw new System.Exception(LocalizedStrings.GetString("ErrorMessage.MapPublishUnknownError"));
        }
	}

	/// <summary>
	/// Same check, using ewa on the validator pointer.
	/// </summary>
	internal static unsafe void ThrowIfNullValidator(AcDbPlotSettingsValidator** self)
	{
        if (!ewa(*self))
        {
            throw new System.Exception(LocalizedStrings.GetString("ErrorMessage.MapPublishUnknownError"));
        }
	}

	/// <summary>
	/// Opens the object, passing gfu() as the class argument, and returns the status without
	/// throwing; check it with IsErrorOk or ThrowIfFailed before using *pObj.
	/// </summary>
	internal static unsafe Quadator.ErrorStatus OpenViewportRecord(AcDbViewportTableRecord** pObj, AcDbObjectId id, AcDb.OpenMode mode, bool openErased)
	{
        Quadator.ErrorStatus acDbObject = acdbOpenAcDbObject((AcDbObject**)pObj, id, mode, gfu(), openErased);
        return acDbObject;
    }

	internal static unsafe bl* GetBlAllocatorFo(bl* self, NativeFormatOps* other)
	{
        return self;
	}

	internal static unsafe bl* GetBlAllocatorGn(bl* self, NativeGuardNode* other)
	{
        return self;
	}

	internal static unsafe void DestroyLongRange(long* _First, long* _Last, NativeGroupRef* _Al)
	{
	}

	internal static unsafe bl* GetBlAllocatorGr(bl* self, NativeGroupRef* other)
	{
        return self;
	}

	/// <summary>
	/// Plain dereference that returns the element pointer the iterator holds.
	/// </summary>
	internal static unsafe bi* DereferenceIterator(bi** _It)
	{
        return *_It;
	}

	internal static unsafe random_access_iterator_tag* RandomAccessTagOf(random_access_iterator_tag* self, bi** first, bi** second)
	{
        return self;
	}

	internal static unsafe _Nonscalar_ptr_iterator_tag NonscalarIteratorTagOfItems(MapMgpItem** first, MapMgpItem** second)
	{
        _Nonscalar_ptr_iterator_tag tag = default(_Nonscalar_ptr_iterator_tag);
        return tag;
	}

	internal static unsafe _Scalar_ptr_iterator_tag ScalarIteratorTagOfLongs(long** first, long** second)
	{
        _Scalar_ptr_iterator_tag tag = default(_Scalar_ptr_iterator_tag);
        return tag;
	}

	/// <summary>
	/// Returns a default move tag; the iterator is not read.
	/// </summary>
	internal static unsafe _Swap_move_tag SwapMoveTagOf(bi** iterator)
	{
        _Swap_move_tag tag = default(_Swap_move_tag);
        return tag;
	}

	internal static unsafe AcMapMgpResource** DereferenceResourceIterator(AcMapMgpResource*** _It)
	{
        return *_It;
	}

	internal static unsafe random_access_iterator_tag* RandomAccessTagOfResources(random_access_iterator_tag* self, AcMapMgpResource*** first, AcMapMgpResource*** second)
	{
        return self;
	}

	internal static unsafe _Undefined_move_tag UndefinedMoveTagOfResources(AcMapMgpResource*** iterator)
	{
        _Undefined_move_tag tag = default(_Undefined_move_tag);
        return tag;
	}

	internal static unsafe MapMgpItem* DereferenceMapItemIterator(MapMgpItem** _It)
	{
        return *_It;
	}

	internal static unsafe random_access_iterator_tag* RandomAccessTagOfItems(random_access_iterator_tag* self, MapMgpItem** first, MapMgpItem** second)
	{
        return self;
	}

	internal static unsafe _Undefined_move_tag UndefinedMoveTagOfItems(MapMgpItem** iterator)
	{
        _Undefined_move_tag tag = default(_Undefined_move_tag);
        return tag;
	}

	internal static unsafe void DestroyLongRangeTagged(long* _First, long* _Last, NativeGroupRef* _Al, _Scalar_ptr_iterator_tag tag)
	{
	}

	internal static unsafe long* DereferenceLongIterator(long** _It)
	{
        return *_It;
	}

	internal static unsafe random_access_iterator_tag* RandomAccessTagOfLongs(random_access_iterator_tag* self, long** first, long** second)
	{
        return self;
	}

	internal static unsafe _Undefined_move_tag UndefinedMoveTagOfLongs(long** iterator)
	{
        _Undefined_move_tag tag = default(_Undefined_move_tag);
        return tag;
	}

	/// <summary>
	/// Runs gbq on the item viewed as bi; self is not read and no memory is freed.
	/// </summary>
	internal static unsafe void DestroyMapItem(NativeGuardNode* self, MapMgpItem* _Ptr)
	{
        gbq((bi*)_Ptr);
	}

	/// <summary>
	/// Same as OpenViewportRecord, with gfi() as the class argument.
	/// </summary>
	internal static unsafe Quadator.ErrorStatus OpenDMItem(AcMapDMItem** pObj, AcDbObjectId id, AcDb.OpenMode mode, bool openErased)
	{
        Quadator.ErrorStatus acDbObject = acdbOpenAcDbObject((AcDbObject**)pObj, id, mode, gfi(), openErased);
        return acDbObject;
    }

	/// <summary>
	/// Same as OpenViewportRecord, with gfv() as the class argument.
	/// </summary>
	internal static unsafe Quadator.ErrorStatus OpenBlockRecord(AcDbBlockTableRecord** pObj, AcDbObjectId id, AcDb.OpenMode mode, bool openErased)
	{
        Quadator.ErrorStatus acDbObject = acdbOpenAcDbObject((AcDbObject**)pObj, id, mode, gfv(), openErased);
        return acDbObject;
    }

	/// <summary>
	/// Same as OpenViewportRecord, with gfw() as the class argument.
	/// </summary>
	internal static unsafe Quadator.ErrorStatus OpenPlotSettings(AcDbPlotSettings** pObj, AcDbObjectId id, AcDb.OpenMode mode, bool openErased)
	{
        Quadator.ErrorStatus acDbObject = acdbOpenAcDbObject((AcDbObject**)pObj, id, mode, gfw(), openErased);
        return acDbObject;
    }

	/// <summary>
	/// Same as OpenViewportRecord, with gft() as the class argument.
	/// </summary>
	internal static unsafe Quadator.ErrorStatus OpenBlockReference(AcDbBlockReference** pObj, AcDbObjectId id, AcDb.OpenMode mode, bool openErased)
	{
        Quadator.ErrorStatus acDbObject = acdbOpenAcDbObject((AcDbObject**)pObj, id, mode, gft(), openErased);
        return acDbObject;
    }

	/// <summary>
	/// The tag argument only selects this overload; the result is the pointer the iterator holds.
	/// </summary>
	internal static unsafe bi* DereferenceCheckedIterator(bi** _It, _Unchanged_checked_iterator_base_type_tag tag)
	{
        return *_It;
	}

	internal static unsafe AcMapMgpResource** DereferenceCheckedResourceIterator(AcMapMgpResource*** _It, _Unchanged_checked_iterator_base_type_tag tag)
	{
        return *_It;
	}

	internal static unsafe MapMgpItem* DereferenceCheckedMapItemIterator(MapMgpItem** _It, _Unchanged_checked_iterator_base_type_tag tag)
	{
        return *_It;
	}

	internal static unsafe long* DereferenceCheckedLongIterator(long** _It, _Unchanged_checked_iterator_base_type_tag tag)
	{
        return *_It;
	}

	internal static unsafe void DestroyMapItemPointer(MapMgpItem* _Ptr)
	{
        gbq((bi*)_Ptr);
	}

	/// <summary>
	/// Same as DeleteNodeWithFlag for a map item: gbq runs first, and bit 0 of flags decides
	/// whether the memory is freed.
	/// </summary>
	internal static unsafe void* DeleteMapItemWithFlag(MapMgpItem* self, uint flags)
	{
        gbq((bi*)self);
        if ((flags & 1U) != 0U)
        {
            delete((void*)self);
        }
        return (void*)self;
	}

	internal static unsafe random_access_iterator_tag* RandomAccessTagOfResourceIterator(random_access_iterator_tag* self, AcMapMgpResource*** iterator)
	{
        return self;
    }

	internal static unsafe random_access_iterator_tag* RandomAccessTagOfLongIterator(random_access_iterator_tag* self, long** iterator)
	{
        return self;
	}

	/// <summary>
	/// Hands both nodes to gcn; SwapNodesChecked below does exactly the same.
	/// </summary>
	internal static unsafe void SwapNodes(bi* _Left, bi* _Right)
	{
        gcn(_Left, _Right);
	}

	internal static unsafe void SwapNodesChecked(bi* _Left, bi* _Right)
	{
        gcn(_Left, _Right);
	}

	/// <summary>
	/// Zero and values whose top bit is set pass through unchanged, because they read as 0 or
	/// negative as int. A positive code keeps its low 16 bits and gains the upper bits 0x80070000:
	/// x = 5 gives 0x80070005, which is -2147024891 as int, and 0x12345 gives 0x80072345.
	/// </summary>
	internal static int HRESULT_FROM_WIN32(uint x)
	{
        uint num;
        if ((int)x <= 0)
        {
            num = x;
        }
        else
        {
            num = (x & 65535U | 2147942400U);
        }
        return (int)num;
	}

	/// <summary>
	/// Applies the HRESULT_FROM_WIN32 mapping to GetLastError and passes the result to
	/// ThrowForHResult. Call it right after the failing Win32 call, before any other call can
	/// overwrite the last error.
	/// </summary>
	internal static void ReportLastWin32Error()
	{
        uint lastError = GetLastError();
        uint num;
        if ((int)lastError <= 0)
        {
            num = lastError;
        }
        else
        {
            num = (lastError & 65535U | 2147942400U);
        }
        ThrowForHResult((int)num);
	}

	/// <summary>
	/// Forwards to gfo and returns the status without checking it.
	/// </summary>
	internal static unsafe Quadator.ErrorStatus OpenBlockTable(AcDbDatabase* self, AcDbBlockTable** pTable, AcDb.OpenMode mode)
	{
        Quadator.ErrorStatus error = gfo(self, pTable, mode);
        return error;
    }

	/// <summary>
	/// Forwards size to gdh and returns its pointer as-is.
	/// </summary>
	internal static unsafe void* AllocateRaw(ulong size)
	{
        void* memory = gdh(size);
        return memory;
	}

	/// <summary>
	/// An object id is held as one 64-bit value in its first slot; writing 42 here and reading it
	/// back with GetObjectIdValue gives 42.
	/// </summary>
	internal static unsafe AcDbObjectId* SetObjectIdValue(AcDbObjectId* self, long oldId)
	{
        *(long*)self = oldId;
        return self;
	}

	internal static unsafe long GetObjectIdValue(AcDbObjectId* self)
	{
        return *(long*)self;
	}
    
    /// <summary>
    /// Forwards to GetTempFileNameW. lpTempFileName must have room for a full path, and a zero
    /// result means failure, after which ReportLastWin32Error can raise the Win32 error.
    /// </summary>
    internal static unsafe uint GetTempFileName(char *
        lpPathName, char *
        lpPrefixString, uint uUnique, char *lpTempFileName)
    {
        uint result = GetTempFileNameW(lpPathName, lpPrefixString, uUnique, lpTempFileName);
        return result;
    }
    
	/// <summary>
	/// Reads the first slot of the ATL object as a narrow-char pointer.
	/// </summary>
	internal static unsafe sbyte* GetAtlChars(ATL.ga* self)
	{
        return (sbyte*)*(long*)self;
	}
}
