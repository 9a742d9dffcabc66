namespace Renritor.Plot.Api
{
    /// <summary>The document could not be locked: it is locked by another context or read-only.</summary>
    public class TbDocumentLockException : PlotRuntimeException
    {
    }
}
