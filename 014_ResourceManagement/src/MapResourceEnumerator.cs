/*
 * Wraps a native enumerator pointer so it can be used as a managed IEnumerator.
 */
using System.Collections;

using Autodesk.Gis.Map3d.Resources;

internal partial class MapResourceEnumerator : IEnumerator
{
    private unsafe ResourceManagement.NativeEnumerator* m_pEnum;

    public unsafe MapResourceEnumerator(ResourceManagement.NativeEnumerator* pEnum)
    {
        this.m_pEnum = pEnum;
    }

    /// <summary>
    /// The body is empty, so Reset leaves the enumerator's position unchanged.
    /// </summary>
    public virtual void Reset()
    {
    }
}
