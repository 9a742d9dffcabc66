namespace Autodesk.Gis.ObjectModels.FeatureSource
{
    /// <summary>
    /// The kind of join used by an attribute relate.
    /// </summary>
    public enum RelateTypeEnum
    {
        /// <summary>
        /// XML stores the member names, so renaming a member breaks reading saved files.
        /// </summary>
        LeftOuter = 0,
        RightOuter = 1,
        Inner = 2,
        Association = 3,
    }
}
