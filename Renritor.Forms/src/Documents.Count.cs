namespace Renritor.Forms
{
    public partial class Documents
    {
        /// <summary>How many documents are open (the open workspace's: one or none).</summary>
        public int Count
        {
            get { return application.Document != null ? 1 : 0; }
        }
    }
}
