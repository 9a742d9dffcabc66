namespace Autodesk.Gis.Map.TextEdit.UI
{
    /// <summary>
    /// The kinds of text AcMapLabelInfo.GetTextType() gives: a layer's label or an annotation
    /// feature's text. (The callers named them AcMapLabelInfo.TextType, which the platform's
    /// TextType property of the same name hides.)
    /// </summary>
    internal static class LabelTextType
    {
        internal const short Label = 0;
        internal const short Annotation = 1;
    }
}
