internal unsafe partial class Module1
{
    /// <summary>
    /// Returns a pointer to the characters held by a native string record. Every caller in this
    /// class wraps the result in new string(char*), which copies characters up to the first null
    /// into a managed string, so later changes to the record do not affect that copy.
    /// </summary>
    [System.Runtime.InteropServices.DllImportAttribute("", EntryPoint="", SetLastError=true, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
    [System.Security.SuppressUnmanagedCodeSecurityAttribute]
    public static extern char* StringData(
        NativeTypes.NativeRecord40A* p0);

    /// <summary>
    /// Copies the contents of the second native string record into the first. OpenLocalFile uses it
    /// as a plain assignment and ignores the returned record pointer.
    /// </summary>
    [System.Runtime.InteropServices.DllImportAttribute("", EntryPoint="", SetLastError=true, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
    [System.Security.SuppressUnmanagedCodeSecurityAttribute]
    public static extern NativeTypes.NativeRecord40A* StringAssign(
        NativeTypes.NativeRecord40A* p0,
        NativeTypes.NativeRecord40A* p1);

    /// <summary>
    /// The native result is one byte, and the U1 return marshalling turns it into a bool.
    /// IsSupportedResType calls this first so that an empty type name is rejected before any
    /// comparison is made.
    /// </summary>
    [System.Runtime.InteropServices.DllImportAttribute("", EntryPoint="", SetLastError=true, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
    [System.Security.SuppressUnmanagedCodeSecurityAttribute]
    [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)]
    public static extern bool StringEmpty(
        NativeTypes.NativeRecord40A* p0);

    /// <summary>
    /// Compares a native string record with a null-terminated wide string. IsSupportedResType only
    /// checks whether the result is zero, so the sign of a nonzero result makes no difference in
    /// this class.
    /// </summary>
    [System.Runtime.InteropServices.DllImportAttribute("", EntryPoint="", SetLastError=true, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
    [System.Security.SuppressUnmanagedCodeSecurityAttribute]
    public static extern int StringCompare(
        NativeTypes.NativeRecord40A* p0,
        char* p1);

    /// <summary>
    /// C-style toupper, which takes and returns an int. A char argument widens to its UTF-16 code
    /// value, so CharLessInsensitive ends up comparing two integers.
    /// </summary>
    [System.Runtime.InteropServices.DllImportAttribute("", EntryPoint="", SetLastError=true, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Unmanaged)]
    [System.Security.SuppressUnmanagedCodeSecurityAttribute]
    public static extern int toupper(
        int p0);

    internal static void ParseMapResourceXml(
        ResourceManagement.MapResource* h,
        NativeTypes.NativeRecord40A* strXml)
    {
    }

    internal static ResourceManagement.CompareResult CompareResource(
        ResourceManagement.MapResource* h,
        ResourceManagement.IMapResource* pOtherResource)
    {
        return ResourceManagement.CompareResult.DodRm_Different;
    }

    internal static ResourceManagement.RMStatus UpdateRelation(
        ResourceManagement.MapResource* h,
        NativeTypes.NativeRecord40A* relationType,
        NativeTypes.NativeRecord40A* strOldUri,
        NativeTypes.NativeRecord40A* strNewUri)
    {
        return ResourceManagement.RMStatus.DodRm_NoReturnError;
    }

    /// <summary>
    /// Resolves a manager from its factory id by delegating to LookupResourceManager, and returns
    /// that result without checking it.
    /// </summary>
    internal static ResourceManagement.ResourceManager* GetRM(
        char* wchRMFactoryId)
    {
        return LookupResourceManager(wchRMFactoryId);
    }

    internal static void OnResourceEvent1(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent2(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent3(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent4(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent5(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent6(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent7(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent8(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent9(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent10(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent11(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent12(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent13(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent14(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static void OnResourceEvent15(ResourceManagement.IRMEventListener* h, ResourceManagement.RMEventArgs* args)
    {
    }

    internal static ResourceManagement.RMStatus EnumerateResources(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.NativeEnumerator** ppEnumerator,
        NativeTypes.NativeRecord40A* rstrUri)
    {
        // Each ResourceManager wrapper from here to SaveToStream works the same way. It reads the
        // first pointer-sized field of the handle h as a ResourceManagerImp* and forwards the
        // remaining arguments to the matching Imp function unchanged. So h must point at a manager
        // whose first field already holds a valid implementation pointer, or every wrapper
        // dereferences garbage.
        return ImpEnumerateResources(*(ResourceManagement.ResourceManagerImp**)h, ppEnumerator, rstrUri);
    }

    [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool IsManagerEmpty(
        ResourceManagement.ResourceManager* h)
    {
        // Uses the same handle dereference as the other wrappers. The bool is marshalled as a
        // single byte, following the U1 convention that every bool-returning method here uses.
        return ImpIsEmpty(*(ResourceManagement.ResourceManagerImp**)h);
    }

    internal static ResourceManagement.RMStatus GetEnumerator2(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.NativeEnumerator** ppEnum)
    {
        // The enumerator is handed back through ppEnum. Only the status code from ImpGetEnumerator
        // comes back as the return value.
        return ImpGetEnumerator(*(ResourceManagement.ResourceManagerImp**)h, ppEnum);
    }

    internal static ResourceManagement.RMStatus Save(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.IMapResource* pResource,
        NativeTypes.NativeRecord40A* rstrUrl,
        ResourceManagement.SaveOptions* options)
    {
        // The three Save overloads all call the overloaded ImpSave name. The compiler picks the
        // target from the argument types: this one passes a single IMapResource together with its
        // URL and options.
        return ImpSave(*(ResourceManagement.ResourceManagerImp**)h, pResource, rstrUrl, options);
    }

    internal static ResourceManagement.RMStatus Save(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.ResourceCollection* colResources,
        NativeTypes.NativeRecord40A* strUrl,
        ResourceManagement.SaveOptions* Options)
    {
        // This overload selects the ImpSave target that takes a whole ResourceCollection rather
        // than one resource.
        return ImpSave(*(ResourceManagement.ResourceManagerImp**)h, colResources, strUrl, Options);
    }

    internal static ResourceManagement.RMStatus Save(
        ResourceManagement.ResourceManager* h,
        NativeTypes.NativeRecord40A* rstrUrl)
    {
        // This overload passes only the URL, with no resource or options, so it selects the
        // two-argument ImpSave.
        return ImpSave(*(ResourceManagement.ResourceManagerImp**)h, rstrUrl);
    }

    [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool IsUriRef(
        ResourceManagement.ResourceManager* h,
        NativeTypes.NativeRecord40A* rstrUriRef)
    {
        return ImpIsUriRef(*(ResourceManagement.ResourceManagerImp**)h, rstrUriRef);
    }

    internal static uint GetVersion(
        ResourceManagement.ResourceManager* h)
    {
        // The version number is returned as-is from the implementation behind the handle.
        return ImpGetVersion(*(ResourceManagement.ResourceManagerImp**)h);
    }

    internal static ResourceManagement.RMStatus GetStatus(
        ResourceManagement.ResourceManager* h)
    {
        return ImpGetStatus(*(ResourceManagement.ResourceManagerImp**)h);
    }

    [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool ContainsUri(
        ResourceManagement.ResourceManager* h,
        NativeTypes.NativeRecord40A* strUri)
    {
        return ImpContainsUri(*(ResourceManagement.ResourceManagerImp**)h, strUri);
    }

    internal static ResourceManagement.RMStatus AddResource(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.IMapResource* pResource,
        ResourceManagement.MetaDataCollection* colMetaData,
        [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)] bool bAutoDetectDependencies,
        char* pszAutoDetectTag)
    {
        // The trailing false is a fixed extra argument to ImpAddResource that callers of this
        // wrapper cannot set.
        return ImpAddResource(*(ResourceManagement.ResourceManagerImp**)h, pResource, colMetaData, bAutoDetectDependencies, pszAutoDetectTag, false);
    }

    internal static ResourceManagement.RMStatus RemoveResource(
        ResourceManagement.ResourceManager* h,
        NativeTypes.NativeRecord40A* strUri,
        [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)] bool bForceRemoval,
        [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)] bool bRemoveChildren)
    {
        // The two flags from the caller are passed through unchanged. As in AddResource, a fixed
        // false is appended as the last argument.
        return ImpRemoveResource(*(ResourceManagement.ResourceManagerImp**)h, strUri, bForceRemoval, bRemoveChildren, false);
    }

    internal static ResourceManagement.RMStatus RegisterResource(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.IMapResource* pResource,
        ResourceManagement.MetaDataCollection* colMetaData,
        [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)] bool bAutoDetectDependencies,
        char* pszAutoDetectTag)
    {
        // Takes the same arguments as AddResource, but ImpRegisterResource gets no extra trailing
        // flag.
        return ImpRegisterResource(*(ResourceManagement.ResourceManagerImp**)h, pResource, colMetaData, bAutoDetectDependencies, pszAutoDetectTag);
    }

    internal static ResourceManagement.RMStatus RenameResource(
        ResourceManagement.ResourceManager* h,
        NativeTypes.NativeRecord40A* rstrOldUri,
        NativeTypes.NativeRecord40A* rstrNewUri)
    {
        return ImpRenameResource(*(ResourceManagement.ResourceManagerImp**)h, rstrOldUri, rstrNewUri);
    }

    internal static ResourceManagement.RMStatus SetResourceData(
        ResourceManagement.ResourceManager* h,
        NativeTypes.NativeRecord40A* strUri,
        NativeTypes.NativeRecord40A* strDataName,
        NativeTypes.NativeRecord40A* strDataType,
        byte* pData,
        int dataSize)
    {
        // pData and dataSize are forwarded without any check here. The caller must make sure
        // dataSize matches the buffer that pData points to.
        return ImpSetResourceData(*(ResourceManagement.ResourceManagerImp**)h, strUri, strDataName, strDataType, pData, dataSize);
    }

    internal static ResourceManagement.RMStatus GetResourceData(
        ResourceManagement.ResourceManager* h,
        byte** ppData,
        int* dataSize,
        NativeTypes.NativeRecord40A* strDataType,
        NativeTypes.NativeRecord40A* strUri,
        NativeTypes.NativeRecord40A* strDataName)
    {
        // The data pointer and its size come back through ppData and dataSize. The arguments are
        // ordered differently from SetResourceData: the type record comes before the URI and the
        // data name.
        return ImpGetResourceData(*(ResourceManagement.ResourceManagerImp**)h, ppData, dataSize, strDataType, strUri, strDataName);
    }

    [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool HasResourceData(
        ResourceManagement.ResourceManager* h,
        NativeTypes.NativeRecord40A* strUri,
        NativeTypes.NativeRecord40A* strDataName)
    {
        return ImpHasResourceData(*(ResourceManagement.ResourceManagerImp**)h, strUri, strDataName);
    }

    internal static ResourceManagement.RMStatus GetResourceTypes(
        ResourceManagement.ResourceManager* h,
        NativeTypes.NativeRecord40A* strUri,
        NativeTypes.NativeStringVector* resDataNames,
        NativeTypes.NativeStringVector* resDataTypes)
    {
        // The two string vectors are passed to the implementation, which fills them for the
        // resource named by strUri.
        return ImpGetResourceTypes(*(ResourceManagement.ResourceManagerImp**)h, strUri, resDataNames, resDataTypes);
    }

    internal static ResourceManagement.RMStatus GetMetaData(
        ResourceManagement.ResourceManager* h,
        NativeTypes.NativeRecord40A* rstrUriRef,
        ResourceManagement.MetaDataCollection* colMetaData)
    {
        return ImpGetMetaData(*(ResourceManagement.ResourceManagerImp**)h, rstrUriRef, colMetaData);
    }

    internal static ResourceManagement.RMStatus SetMetaData(
        ResourceManagement.ResourceManager* h,
        NativeTypes.NativeRecord40A* rstrUriRef,
        ResourceManagement.MetaDataCollection* colMetaData)
    {
        return ImpSetMetaData(*(ResourceManagement.ResourceManagerImp**)h, rstrUriRef, colMetaData);
    }

    internal static ResourceManagement.RMStatus GetResourceByUri(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.IMapResource** rpResource,
        NativeTypes.NativeRecord40A* rstrUriRef)
    {
        return ImpGetResourceByUri(*(ResourceManagement.ResourceManagerImp**)h, rpResource, rstrUriRef);
    }

    internal static ResourceManagement.RMStatus EnumerateUri(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.NativeEnumerator** ppEnum,
        NativeTypes.NativeRecord40A* rstrUriRef)
    {
        // EnumerateUri passes null as a fourth argument to ImpEnumerateUri, whereas
        // EnumerateUriAlt below calls a separate three-argument implementation.
        return ImpEnumerateUri(*(ResourceManagement.ResourceManagerImp**)h, ppEnum, rstrUriRef, null);
    }

    internal static ResourceManagement.RMStatus EnumerateUriAlt(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.NativeEnumerator** ppEnum,
        NativeTypes.NativeRecord40A* rstrUriRef)
    {
        return ImpEnumerateUriAlt(*(ResourceManagement.ResourceManagerImp**)h, ppEnum, rstrUriRef);
    }

    internal static ResourceManagement.RMStatus RegisterUriHandler(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.IUriSchemeHandler* pHandler)
    {
        return ImpRegisterUriHandler(*(ResourceManagement.ResourceManagerImp**)h, pHandler);
    }

    internal static ResourceManagement.RMStatus UnregisterUriHandler(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.IUriSchemeHandler* pHandler)
    {
        return ImpUnregisterUriHandler(*(ResourceManagement.ResourceManagerImp**)h, pHandler);
    }

    internal static ResourceManagement.RMStatus RegisterService(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.IMapResourceService* pService)
    {
        return ImpRegisterService(*(ResourceManagement.ResourceManagerImp**)h, pService);
    }

    internal static ResourceManagement.RMStatus UnregisterService(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.IMapResourceService* pService)
    {
        return ImpUnregisterService(*(ResourceManagement.ResourceManagerImp**)h, pService);
    }

    internal static ResourceManagement.RMStatus GetService(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.IMapResourceService** rpService,
        NativeTypes.NativeRecord40A* resType)
    {
        return ImpGetService(*(ResourceManagement.ResourceManagerImp**)h, rpService, resType);
    }

    internal static ResourceManagement.RMStatus RegisterListener(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.IRMEventListener* pListener,
        int nPriorityDuringCallback)
    {
        // nPriorityDuringCallback is forwarded untouched. Its meaning and range are decided by
        // ImpRegisterListener.
        return ImpRegisterListener(*(ResourceManagement.ResourceManagerImp**)h, pListener, nPriorityDuringCallback);
    }

    internal static ResourceManagement.RMStatus UnregisterListener(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.IRMEventListener* pListener)
    {
        return ImpUnregisterListener(*(ResourceManagement.ResourceManagerImp**)h, pListener);
    }

    internal static ResourceManagement.RMStatus CloneResource(
        ResourceManagement.ResourceManager* h,
        ResourceManagement.IMapResource* pClonedResource)
    {
        return ImpCloneResource(*(ResourceManagement.ResourceManagerImp**)h, pClonedResource);
    }

    internal static void SaveToStream(
        ResourceManagement.ResourceManager* h,
        NativeTypes.NativeStream* stream)
    {
        // The caller gets no status back from this call.
        ImpSaveToStream(*(ResourceManagement.ResourceManagerImp**)h, stream);
    }

    [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool CharLessInsensitive(
        [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U2)] char c1,
        [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U2)] char c2)
    {
        // Orders two characters by their uppercased codes. For example, c1 = 'a' and c2 = 'B'
        // become 65 and 66, giving true, while 'b' against 'B' gives 66 < 66, which is false, so
        // those two count as equal.
        return toupper(c1) < toupper(c2);
    }

    /// <summary>
    /// Prepares a holder whose first pointer-sized slot owns a null-terminated UTF-16 copy of str.
    /// That slot is read later by StringToCIFPtr and released by FreeStringToCIF.
    /// </summary>
    internal static StringToCIF* StringToCIFInit(
        StringToCIF* h,
        string str)
    {
        *(char**)h = null;
        // When str is null the slot stays null. StringToCIFPtr then yields null, and
        // FreeStringToCIF hands IntPtr.Zero to FreeHGlobal, which does nothing.
        if (null != str)
        {
            char* pStr;
            // StringToHGlobalUni allocates unmanaged memory and copies str into it as UTF-16 with
            // a terminating null. The garbage collector never frees this block, so FreeStringToCIF
            // must be called once for every successful init.
            System.IntPtr pin_ptr_1 = System.Runtime.InteropServices.Marshal.StringToHGlobalUni(str);
            pStr = (char*)pin_ptr_1.ToPointer();
            *(char**)h = pStr;
        }
        // Returns the holder itself so that the call can be chained or used as an expression.
        return h;
    }

    internal static void FreeStringToCIF(
        StringToCIF* h)
    {
        // Wraps whatever pointer is stored in the first slot. The slot is not cleared afterwards,
        // so StringToCIFPtr must not be used on this holder once it has been freed.
        System.IntPtr pR_1 = new System.IntPtr(*(void**)h);
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pR_1);
    }

    internal static char* StringToCIFPtr(
        StringToCIF* h)
    {
        // The returned pointer stays valid only from StringToCIFInit until FreeStringToCIF.
        return *(char**)h;
    }

    internal static string BuildStreamUri(
        NativeTypes.NativeRecord40A* strStreamName)
    {
        var builder = new System.Text.StringBuilder();
        if (null == builder)
            return null;
        // The URI is a fixed prefix, then the stream name, then StreamUriSuffix. For a name
        // "roads" the result is the prefix followed by "roads" and then the suffix.
        builder.Append("http://resources.example/gis/resource/definitions/");
        builder.Append(new string(StringData(strStreamName)));
        builder.Append(new string(StreamUriSuffix));
        return builder.ToString();
    }

    internal static string BuildStringUri(
        NativeTypes.NativeRecord40A* strStringName)
    {
        var builder = new System.Text.StringBuilder();
        if (null == builder)
            return null;
        // Built the same way as BuildStreamUri. Only the trailing part differs, using
        // StringUriSuffix instead of StreamUriSuffix.
        builder.Append("http://resources.example/gis/resource/definitions/");
        builder.Append(new string(StringData(strStringName)));
        builder.Append(new string(StringUriSuffix));
        return builder.ToString();
    }

    internal static ResourceManagement.RMStatus UpdateResourceUri(
        ResourceManagement.ResourceManagerImp* h,
        Autodesk.Gis.Map.Internal.ResourceManager.Model pModel,
        NativeTypes.NativeRecord40A* strOldUri,
        NativeTypes.NativeRecord40A* strNewUri)
    {
        // The cast to object forces a plain reference comparison, so any == operator overloaded on
        // Model is never called here.
        if (null == (object)pModel)
            return ResourceManagement.RMStatus.DodRm_InvalidResource;
        // The change notification fires before any statements move, and it receives both the old
        // and the new URI.
        TriggerGenericModelChanged(h, pModel, strOldUri, strNewUri);
        // The status from MoveStatements is not passed on. Whenever the model is non-null, the
        // caller receives NoReturnError.
        MoveStatements(h, pModel, strOldUri, strNewUri);
        return ResourceManagement.RMStatus.DodRm_NoReturnError;
    }

    internal static ResourceManagement.RMStatus MoveStatements(
        ResourceManagement.ResourceManagerImp* h,
        Autodesk.Gis.Map.Internal.ResourceManager.Model pModel,
        NativeTypes.NativeRecord40A* strOldUri,
        NativeTypes.NativeRecord40A* strNewUri)
    {
        System.Collections.Generic.List<Autodesk.Gis.Map.Internal.ResourceManager.Statement> newStatements;
        ResourceManagement.RMStatus rmStatus;
        System.Collections.IEnumerator pEnum = null;
        string objectValue;
        Autodesk.Gis.Map.Internal.ResourceManager.Node statementNode;
        Autodesk.Gis.Map.Internal.ResourceManager.Statement statement;
        System.IDisposable idispose;
        Autodesk.Gis.Map.Internal.ResourceManager.Node nodeUri;
        bool bIsString;
        Autodesk.Gis.Map.Internal.ResourceManager.Statement _statement;
        Autodesk.Gis.Map.Internal.ResourceManager.Node nodeUri_1;
        Autodesk.Gis.Map.Internal.ResourceManager.Node objectNode;
        string triplePred;
        int index;
        // Only the subject is used to filter; the predicate and object are left null. Statements
        // that mention the old URI only as predicate or object are therefore not moved.
        var strOldUri_ = new string(StringData(strOldUri));
        // If the search fails or yields no enumerator, its status is returned as-is and the model
        // is left untouched.
        rmStatus = FindStatements(ref pEnum, pModel, strOldUri_, null, null);
        if (ResourceManagement.RMStatus.DodRm_NoReturnError == rmStatus 
            && null != pEnum)
        {
            // Replacement statements are built into this list first, and the model is changed only
            // after the enumeration is finished.
            newStatements = new System.Collections.Generic.List<Autodesk.Gis.Map.Internal.ResourceManager.Statement>();
            if (pEnum.MoveNext())
            {
                do
                {
                    statement = (Autodesk.Gis.Map.Internal.ResourceManager.Statement)pEnum.Current;
                    // Null entries from the enumerator are skipped, so they produce no
                    // replacement.
                    if (null != (object)statement)
                    {
                        // Each copy gets the new URI as its subject while keeping the original
                        // predicate URI and object.
                        string newUri = new string(StringData(strNewUri));
                        triplePred = statement.Predicate.Uri.ToString();
                        statementNode = statement.Object;
                        // A literal object keeps its text. Any other object is assumed to be a URI
                        // node and is rebuilt from its URI string.
                        bIsString = (Autodesk.Gis.Map.Internal.ResourceManager.NodeType.Literal == statementNode.Type);
                        if (bIsString)                                              
                            objectValue = statementNode.Literal;
                        else                                                        
                            objectValue = statementNode.Uri.ToString();                            
                        nodeUri = new Autodesk.Gis.Map.Internal.ResourceManager.Node(new Autodesk.Gis.Map.Internal.ResourceManager.Uri(newUri));
                        nodeUri_1 = new Autodesk.Gis.Map.Internal.ResourceManager.Node(new Autodesk.Gis.Map.Internal.ResourceManager.Uri(triplePred));
                        if (bIsString)
                        {
                            // Only the text of a literal is carried over; the new node always gets
                            // the language "en" and the flag true.
                            objectNode = new Autodesk.Gis.Map.Internal.ResourceManager.Node(objectValue, "en", true);
                        }
                        else
                        {
                            objectNode = new Autodesk.Gis.Map.Internal.ResourceManager.Node(new Autodesk.Gis.Map.Internal.ResourceManager.Uri(objectValue));
                        }
                        _statement = new Autodesk.Gis.Map.Internal.ResourceManager.Statement(nodeUri, nodeUri_1, objectNode);
                        newStatements.Add(_statement);
                    }
                }
                while (pEnum.MoveNext());
            }
            // Old-subject statements are removed before the copies are added. If the old and new
            // URIs are equal, adding first would let this removal delete the new copies as well.
            // The status from this removal is what the method returns.
            rmStatus = RemoveStatements(pModel, new string(StringData(strOldUri)), null, null); 
            index = 0;
            if (index < newStatements.Count)
            {
                do
                {
                    // Copies are added in the order in which the search found the originals. Each
                    // list entry is disposed right after it is added, if it implements
                    // IDisposable.
                    pModel.AddStatement(newStatements[index]);
                    idispose = newStatements[index] as System.IDisposable;
                    if (null != idispose) idispose.Dispose();
                    index++;
                }
                while (index < newStatements.Count);
            }                  			
            return rmStatus;
        }
        return rmStatus;
    }

    internal static ResourceManagement.RMStatus SerializeLayerSchema(
        ResourceManagement.ResourceManagerImp* h,
        NativeTypes.NativeRecord40A* rstrUrl,
        Autodesk.Gis.Map.Internal.ResourceManager.Model pModel)
    {
        var pRDFSerializer = new Autodesk.Gis.Map.Internal.ResourceManager.Serializer();
        if (null == (object)pRDFSerializer)
            return ResourceManagement.RMStatus.DodRm_AllocationFailed;
        // Fixed subject name for the schema statement. Together with the schema type URI it marks
        // the serialized model as a layer schema.
        const string strPredUri = "LayerSchema";
        string strUri;
        Autodesk.Gis.Map.Internal.ResourceManager.Node pPredNode;
        Autodesk.Gis.Map.Internal.ResourceManager.Uri pTypeUri;
        Autodesk.Gis.Map.Internal.ResourceManager.Statement pStatement;
        Autodesk.Gis.Map.Internal.ResourceManager.Node pSubject;
        Autodesk.Gis.Map.Internal.ResourceManager.Node pObject;
        // The second URI in the statement is the schema metadata type string supplied by RdfUris.
        string strSchemaType = RdfUris.GetMetaDataString(InternalMetaDataType.Schema); 
        Autodesk.Gis.Map.Internal.ResourceManager.Uri pSchemaPred = new Autodesk.Gis.Map.Internal.ResourceManager.Uri(strPredUri);
        pTypeUri = new Autodesk.Gis.Map.Internal.ResourceManager.Uri(strSchemaType);
        pSubject = new Autodesk.Gis.Map.Internal.ResourceManager.Node(pSchemaPred);
        pObject = new Autodesk.Gis.Map.Internal.ResourceManager.Node(pTypeUri);
        uint nModelVersion = ModelVersion;
        // The model version is stored as a decimal literal with language "en"; a version of 7
        // becomes the text "7".
        pPredNode = new Autodesk.Gis.Map.Internal.ResourceManager.Node(nModelVersion.ToString(), "en", true);
        // The arguments go into the statement's subject, predicate and object positions in the
        // same order that MoveStatements uses.
        pStatement = new Autodesk.Gis.Map.Internal.ResourceManager.Statement(pSubject, pObject, pPredNode);
        // The statement is added to the caller's model itself, not to a copy, so it remains in the
        // model after this call.
        pModel.AddStatement(pStatement);
        strUri = new string(StringData(rstrUrl));
        // The whole model is written to the URL taken from rstrUrl. NoReturnError is returned
        // whenever this point is reached.
        pRDFSerializer.SerializeModel(strUri, pModel);
        return ResourceManagement.RMStatus.DodRm_NoReturnError;
    }

    internal static ResourceManagement.RMStatus FindStatements(
        ref System.Collections.IEnumerator pEnum,
        Autodesk.Gis.Map.Internal.ResourceManager.Model model,
        string pmstrSubject,
        string pmstrPredicate,
        string pmstrObject)
    {
        // pEnum is cleared first so that a caller never keeps an enumerator from an earlier
        // search.
        pEnum = null;
        // A null or empty string leaves that position of the pattern null. Callers use this to fix
        // only the subject. All three filled positions are built as URI nodes, so pmstrObject can
        // never describe a literal object.
        var subjNode = string.IsNullOrEmpty(pmstrSubject) ? null : new Autodesk.Gis.Map.Internal.ResourceManager.Node(new Autodesk.Gis.Map.Internal.ResourceManager.Uri(pmstrSubject));
        var predNode = string.IsNullOrEmpty(pmstrPredicate) ? null : new Autodesk.Gis.Map.Internal.ResourceManager.Node(new Autodesk.Gis.Map.Internal.ResourceManager.Uri(pmstrPredicate));
        var objNode = string.IsNullOrEmpty(pmstrObject) ? null : new Autodesk.Gis.Map.Internal.ResourceManager.Node(new Autodesk.Gis.Map.Internal.ResourceManager.Uri(pmstrObject));
        var pSearch = new Autodesk.Gis.Map.Internal.ResourceManager.Statement(subjNode, predNode, objNode);

        if (null == (object)pSearch)     
            return ResourceManagement.RMStatus.DodRm_AllocationFailed;	

        // The caller receives the enumerator over the search results, and NoReturnError is
        // returned with it.
        pEnum = model.FindStatements(pSearch).GetEnumerator();
        return ResourceManagement.RMStatus.DodRm_NoReturnError;
    }

    internal static ResourceManagement.RMStatus RemoveStatements(
        Autodesk.Gis.Map.Internal.ResourceManager.Model model,
        string pmstrSubject,
        string pmstrPredicate,
        string pmstrObject)
    {
        System.Collections.IEnumerator pEnum = null;
        int __local1;
        System.Collections.Generic.List<Autodesk.Gis.Map.Internal.ResourceManager.Statement> delList;
        System.IDisposable idispose;
        // Runs the same pattern search that MoveStatements and HasStatements use.
        ResourceManagement.RMStatus rmStatus = FindStatements(ref pEnum, model, pmstrSubject, pmstrPredicate, pmstrObject);

        if (ResourceManagement.RMStatus.DodRm_NoReturnError == rmStatus 
            && null != pEnum)
        {
            // All matches are copied into a list first, so the search enumerator is finished
            // before any statement is removed from the model.
            delList = new System.Collections.Generic.List<Autodesk.Gis.Map.Internal.ResourceManager.Statement>();
            if (pEnum.MoveNext())
            {
                do
                {
                    delList.Add((Autodesk.Gis.Map.Internal.ResourceManager.Statement)pEnum.Current);
                }
                while (pEnum.MoveNext());
            }
            __local1 = 0;
            if (__local1 < delList.Count)
            {
                do
                {
                    // Each match is removed from the model and then disposed if it implements
                    // IDisposable.
                    model.RemoveStatement(delList[__local1]);
                    idispose = delList[__local1] as System.IDisposable;
                    if (null != idispose) idispose.Dispose();
                    __local1++;
                }
                while (__local1 < delList.Count);
            }
            // The method reports success even when the search matched nothing and nothing was
            // removed.
            return ResourceManagement.RMStatus.DodRm_NoReturnError;
        }
        return rmStatus;
    }

    [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool HasStatements(
        ResourceManagement.ResourceManagerImp* h,
        Autodesk.Gis.Map.Internal.ResourceManager.Model pModel,
        NativeTypes.NativeRecord40A* strUri)
    {
        System.Collections.IEnumerator pEnum;
        var pStrUri = new string(StringData(strUri));
        pEnum = null;
        // Returns true only if at least one statement has strUri as its subject. MoveNext is
        // called once, and the enumerator is then dropped.
        return 
            (ResourceManagement.RMStatus.DodRm_NoReturnError == FindStatements(ref pEnum, pModel, pStrUri, null, null) 
             && null != pEnum && pEnum.MoveNext()) 
                ? true : false;
    }

    [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.U1)]
    internal static bool IsSupportedResType(
        ResourceManagement.ResourceManagerImp* h,
        NativeTypes.NativeRecord40A* strResType)
    {
        // An empty type name returns false, and so does a name equal to NotSupportedResourceType
        // (a zero from StringCompare). Any other name returns true.
        return 
            (!StringEmpty(strResType) 
             && 0 != StringCompare(strResType, NotSupportedResourceType)) 
                ? true : false;
    }

    internal static ResourceManagement.RMStatus OpenLocalFile(
        ResourceManagement.FileSchemeHandler* h,
        NativeTypes.NativeRecord40A* strLocalFile,
        NativeTypes.NativeRecord40A* strURL)
    {
        // No file is opened here. The URL record is copied into strLocalFile unchanged, so the
        // caller gets the URL back as the local path, and the call always returns NoReturnError.
        StringAssign(strLocalFile, strURL);
        return ResourceManagement.RMStatus.DodRm_NoReturnError;
    }
}
