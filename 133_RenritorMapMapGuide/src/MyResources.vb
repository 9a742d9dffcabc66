''' <summary>The map interface's strings, from Resources.resx.</summary>
Namespace My.Resources
    ''' <summary>
    ''' Members of a module are shared, so every caller reads through the one manager below. Each
    ''' property passes a fixed key to that manager, and each key is spelled exactly like its
    ''' property name. Renaming a key in Resources.resx therefore means renaming the literal here
    ''' too.
    ''' </summary>
    Public Module Resources
        ''' <summary>
        ''' The manager is built once, when the module is first used. The base name must equal the
        ''' name of the embedded .resources inside the assembly that holds this module. If no such
        ''' resource exists, nothing fails here; the first GetString call throws
        ''' MissingManifestResourceException instead.
        ''' </summary>
        Private ReadOnly manager As New Global.System.Resources.ResourceManager("Renritor.Map.MapGuide.Resources", GetType(Resources).Assembly)

        ''' <summary>
        ''' Each getter asks the manager again on every read and keeps nothing itself. The manager
        ''' caches the resource sets it has loaded for each culture, so repeated reads do not reload
        ''' them. A UI culture change between two reads gives the second read the new culture's
        ''' text.
        ''' </summary>
        Public ReadOnly Property ArgumentErrorAtSelectionFeatures() As String
            Get
                ' GetString(name) looks in the current thread's UI culture first, then its parent
                ' cultures, then the neutral resources. A key found nowhere returns Nothing, not
                ' an exception. A caller that formats or joins this result must therefore allow
                ' for Nothing.
                Return manager.GetString("ArgumentErrorAtSelectionFeatures")
            End Get
        End Property

        Public ReadOnly Property ClientSymbolLayerExceptionThrow() As String
            Get
                ' The key is a plain string, so the compiler never checks it against the resx. A
                ' misspelt literal still builds and only shows up at run time, as a Nothing
                ' result.
                Return manager.GetString("ClientSymbolLayerExceptionThrow")
            End Get
        End Property

        Public ReadOnly Property InputHeight() As String
            Get
                Return manager.GetString("InputHeight")
            End Get
        End Property

        ''' <summary>
        ''' This key and KeyWordPrompt_Yes below are two separate entries looked up independently.
        ''' Each culture's resx needs both, or one of them falls back to a parent culture on its
        ''' own.
        ''' </summary>
        Public ReadOnly Property KeyWordPrompt_No() As String
            Get
                Return manager.GetString("KeyWordPrompt_No")
            End Get
        End Property

        Public ReadOnly Property KeyWordPrompt_Yes() As String
            Get
                Return manager.GetString("KeyWordPrompt_Yes")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceCannotBeFound() As String
            Get
                Return manager.GetString("MapInterfaceCannotBeFound")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceCantAccess() As String
            Get
                Return manager.GetString("MapInterfaceCantAccess")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceCheckAdministrator() As String
            Get
                Return manager.GetString("MapInterfaceCheckAdministrator")
            End Get
        End Property

        ''' <summary>
        ''' Lookups compare names case-sensitively, because the manager's IgnoreCase stays False.
        ''' The key must match the resx entry exactly, shortened ending included.
        ''' </summary>
        Public ReadOnly Property MapInterfaceErrorInDigitiz() As String
            Get
                Return manager.GetString("MapInterfaceErrorInDigitiz")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceErrorInMapInterfaceExecuteUpdate() As String
            Get
                Return manager.GetString("MapInterfaceErrorInMapInterfaceExecuteUpdate")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceErrorMessage() As String
            Get
                Return manager.GetString("MapInterfaceErrorMessage")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceErrorOnJob() As String
            Get
                Return manager.GetString("MapInterfaceErrorOnJob")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceErrorOnParsingPoint() As String
            Get
                Return manager.GetString("MapInterfaceErrorOnParsingPoint")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceExpressionIsNothing() As String
            Get
                Return manager.GetString("MapInterfaceExpressionIsNothing")
            End Get
        End Property

        ''' <summary>
        ''' Every getter here has the same shape: a read-only property with no setter and one
        ''' GetString call. Adding a string means adding a resx entry and a getter that passes the
        ''' same name as a literal.
        ''' </summary>
        Public ReadOnly Property MapInterfaceFailToParse() As String
            Get
                Return manager.GetString("MapInterfaceFailToParse")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceFeatureTypeNotAvai() As String
            Get
                Return manager.GetString("MapInterfaceFeatureTypeNotAvai")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceFrom() As String
            Get
                Return manager.GetString("MapInterfaceFrom")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceLayersNotFoundInMap() As String
            Get
                Return manager.GetString("MapInterfaceLayersNotFoundInMap")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceNoCsConversion() As String
            Get
                Return manager.GetString("MapInterfaceNoCsConversion")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceNoFeatureFound() As String
            Get
                Return manager.GetString("MapInterfaceNoFeatureFound")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceNoFeatureSelected() As String
            Get
                Return manager.GetString("MapInterfaceNoFeatureSelected")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceNoFeatureType() As String
            Get
                Return manager.GetString("MapInterfaceNoFeatureType")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceSelectFeature() As String
            Get
                Return manager.GetString("MapInterfaceSelectFeature")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceTheGeometryTypeIsNotSuppor() As String
            Get
                Return manager.GetString("MapInterfaceTheGeometryTypeIsNotSuppor")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceTheLayers() As String
            Get
                Return manager.GetString("MapInterfaceTheLayers")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceTooManyFeaturesSelected() As String
            Get
                Return manager.GetString("MapInterfaceTooManyFeaturesSelected")
            End Get
        End Property

        ''' <summary>
        ''' The literal is used exactly as written. Changing its spelling to read better would no
        ''' longer match the resx entry, and the property would return Nothing.
        ''' </summary>
        Public ReadOnly Property MapInterfaceTotestMustNeither() As String
            Get
                Return manager.GetString("MapInterfaceTotestMustNeither")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceUseInteractionCallDelete() As String
            Get
                Return manager.GetString("MapInterfaceUseInteractionCallDelete")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceUseInteractionDigiLinestr() As String
            Get
                Return manager.GetString("MapInterfaceUseInteractionDigiLinestr")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceUseInteractionDigiPoint() As String
            Get
                Return manager.GetString("MapInterfaceUseInteractionDigiPoint")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceUseInteractionInCogo() As String
            Get
                Return manager.GetString("MapInterfaceUseInteractionInCogo")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceUseInteractionInfo() As String
            Get
                Return manager.GetString("MapInterfaceUseInteractionInfo")
            End Get
        End Property

        Public ReadOnly Property MapInterfaceUseShiftToSelectMore() As String
            Get
                Return manager.GetString("MapInterfaceUseShiftToSelectMore")
            End Get
        End Property

        ''' <summary>
        ''' Here "Mapinterface" has a lowercase i after Map, unlike the keys above it. Because names
        ''' are compared case-sensitively, the resx entry must keep that casing, and so must any
        ''' code that refers to this property.
        ''' </summary>
        Public ReadOnly Property MapinterfaceOperationCancelled() As String
            Get
                Return manager.GetString("MapinterfaceOperationCancelled")
            End Get
        End Property

        ''' <summary>
        ''' This key shares the lowercase-i spelling of the one above and follows the same
        ''' case-sensitive rule.
        ''' </summary>
        Public ReadOnly Property MapinterfaceSomeFeatureToBeHighlighted() As String
            Get
                Return manager.GetString("MapinterfaceSomeFeatureToBeHighlighted")
            End Get
        End Property

        Public ReadOnly Property NoLayerAvailable() As String
            Get
                Return manager.GetString("NoLayerAvailable")
            End Get
        End Property

        Public ReadOnly Property PleaseSpecifyCoordinateSystem() As String
            Get
                Return manager.GetString("PleaseSpecifyCoordinateSystem")
            End Get
        End Property

        ''' <summary>
        ''' The keys from here to TBCmdTooltip share the TBCmd prefix. They are still looked up one
        ''' by one through the same manager, with no grouping of their own.
        ''' </summary>
        Public ReadOnly Property TBCmdCommand() As String
            Get
                Return manager.GetString("TBCmdCommand")
            End Get
        End Property

        Public ReadOnly Property TBCmdInputtingCancelled() As String
            Get
                Return manager.GetString("TBCmdInputtingCancelled")
            End Get
        End Property

        ''' <summary>
        ''' This getter and TBCmdPleaseInputNumericValue below are separate keys. A culture that
        ''' supplies only one of them shows that one translated and the other from its fallback
        ''' culture.
        ''' </summary>
        Public ReadOnly Property TBCmdPleaseInputIntegerValue() As String
            Get
                Return manager.GetString("TBCmdPleaseInputIntegerValue")
            End Get
        End Property

        Public ReadOnly Property TBCmdPleaseInputNumericValue() As String
            Get
                Return manager.GetString("TBCmdPleaseInputNumericValue")
            End Get
        End Property

        Public ReadOnly Property TBCmdPleaseInputRightValue() As String
            Get
                Return manager.GetString("TBCmdPleaseInputRightValue")
            End Get
        End Property

        Public ReadOnly Property TBCmdPleaseInputStringValue() As String
            Get
                Return manager.GetString("TBCmdPleaseInputStringValue")
            End Get
        End Property

        Public ReadOnly Property TBCmdSpaceNotAllow() As String
            Get
                Return manager.GetString("TBCmdSpaceNotAllow")
            End Get
        End Property

        Public ReadOnly Property TBCmdTooltip() As String
            Get
                Return manager.GetString("TBCmdTooltip")
            End Get
        End Property

        ''' <summary>
        ''' The keys from here to the end start with a lowercase "msg", and the property names copy
        ''' them unchanged. An entry renamed in the resx with different casing would compile but
        ''' return Nothing.
        ''' </summary>
        Public ReadOnly Property msgConvertingDistanceEndPointFailed() As String
            Get
                Return manager.GetString("msgConvertingDistanceEndPointFailed")
            End Get
        End Property

        Public ReadOnly Property msgConvertingDistanceOriginFailed() As String
            Get
                Return manager.GetString("msgConvertingDistanceOriginFailed")
            End Get
        End Property

        Public ReadOnly Property msgConvertingExtremsFailed() As String
            Get
                Return manager.GetString("msgConvertingExtremsFailed")
            End Get
        End Property

        Public ReadOnly Property msgConvertingGeometryFailed() As String
            Get
                Return manager.GetString("msgConvertingGeometryFailed")
            End Get
        End Property

        Public ReadOnly Property msgConvertingPickPointFailed() As String
            Get
                Return manager.GetString("msgConvertingPickPointFailed")
            End Get
        End Property

        ''' <summary>
        ''' Each of these msg keys is resolved independently. Translating some of them for a culture
        ''' leaves the rest on the neutral text rather than failing.
        ''' </summary>
        Public ReadOnly Property msgConvertingPointOriginFailed() As String
            Get
                Return manager.GetString("msgConvertingPointOriginFailed")
            End Get
        End Property

        Public ReadOnly Property msgConvertingPolygonGeometryFailed() As String
            Get
                Return manager.GetString("msgConvertingPolygonGeometryFailed")
            End Get
        End Property

        Public ReadOnly Property msgConvertingRectangleGeometryFailed() As String
            Get
                Return manager.GetString("msgConvertingRectangleGeometryFailed")
            End Get
        End Property

        Public ReadOnly Property msgConvertingSelectedPointFailed() As String
            Get
                Return manager.GetString("msgConvertingSelectedPointFailed")
            End Get
        End Property

        ''' <summary>
        ''' This is the last getter. Any string the resx holds without a property here can still be
        ''' read directly with the manager's GetString and the same key.
        ''' </summary>
        Public ReadOnly Property msgConvertingZoomFailed() As String
            Get
                Return manager.GetString("msgConvertingZoomFailed")
            End Get
        End Property

    End Module
End Namespace
