namespace ObreRel.Civil3D.Export
{
    /// <summary>
    /// Check state of a selector node, used as its state image index: 0 checked, 1 unchecked,
    /// 2 partly checked children.
    /// </summary>
    public enum ProspectorNodeState
    {
        Checked = 0,
        UnChecked = 1,
        TriState = 2
    }
}
