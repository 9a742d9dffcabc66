namespace Autodesk.Gis.UI.EnhancedStyleEditor.View
{
    /// <summary>
    /// Which of the two editors is open: the label editor shows a rule's labels, the style editor
    /// its symbols (a removal then selects the next entry of the list shown). Each editor's
    /// Initialize says which is open.
    /// </summary>
    public static class EnhancedStyleEditor
    {
        public static bool IsLabelEditor { get; set; }
    }
}
