namespace Renritor.Config
{
    /// <summary>The product's programs.</summary>
    public enum Product
    {
        Client,
        SqlSheet,
        /// <summary>No program has said yet which it is (the web site sets itself in each session domain).</summary>
        None,
        Web,
        /// <summary>The web site, as the web plot library (156) names it.</summary>
        GeoWeb = Web
    }

    /// <summary>
    /// Names of the product's programs and which of them runs in this process (none until a
    /// program says, the web site in each session domain; its name is the client's until then).
    /// </summary>
    public static class ProductInfo
    {
        public const string ClientProductName = "Renritor";
        public const string SqlSheetProductName = "Renritor SqlSheet";
        public const string WebProductName = "Renritor Web";

        private static Product currentlyRunning = Product.None;

        public static Product CurrentlyRunning
        {
            get { return currentlyRunning; }
        }

        public static void SetCurrentlyRunningProduct(Product product)
        {
            currentlyRunning = product;
        }

        public static string CurrentlyRunningProductName
        {
            get { return currentlyRunning == Product.SqlSheet ? SqlSheetProductName : currentlyRunning == Product.Web ? WebProductName : ClientProductName; }
        }
    }
}
