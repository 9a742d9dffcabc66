namespace ObreRel.Civil3D.Export
{
    /// <summary>
    /// The kind of an export element. Elements write their kind by its name and the readers
    /// switch on those names, so a member must not be renamed.
    /// </summary>
    public enum ExportElementType
    {
        Undefined,
        NodeParent,
        C3DSurface,
        C3DSite,
        C3DPointGroup,
        C3DCorridor,
        C3DBaseBaseLine,
        C3DBaseLine,
        C3DOffsetBaseLine,
        C3DHardcodedOffsetBaseLine,
        C3DOffsetBaseLines,
        C3DBaseLineRegion,
        C3DBaseLineFeatureLines,
        C3DFeatureLinesCol,
        C3DFeatureLines,
        C3DFeatureLine,
        C3DAssembly,
        C3DSubAssembly,
        C3DAppliedAssemblies,
        C3DAppliedAssembly,
        C3DAppliedSubAssemblies,
        C3DAppliedSubAssembly,
        C3DCalculatedLink,
        C3DCalculatedShape,
        C3DRoadwayLink,
        C3DRoadwayShape,
        CorridorStrip,
        CorridorStation
    }
}
