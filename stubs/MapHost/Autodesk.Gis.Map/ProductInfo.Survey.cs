// Stand-in for the map add-on's product information (Autodesk.Gis.Map.ProductInfo), which the
// survey add-on (054) writes as the application of a new project: read from this stand-in's own
// assembly attributes (name, version, company); the stand-in has no product web site.
using System.Reflection;

namespace Autodesk.Gis.Map
{
    public class ProductInfo
    {
        public string ProductName { get; private set; }
        public string ProductVersion { get; private set; }
        public string ProductCompany { get; private set; }
        public string ProductUrl { get; private set; }

        public static ProductInfo GetProductInfo()
        {
            Assembly assembly = typeof(ProductInfo).Assembly;
            AssemblyProductAttribute product = assembly.GetCustomAttribute<AssemblyProductAttribute>();
            AssemblyCompanyAttribute company = assembly.GetCustomAttribute<AssemblyCompanyAttribute>();
            return new ProductInfo
            {
                ProductName = product != null ? product.Product : assembly.GetName().Name,
                ProductVersion = assembly.GetName().Version.ToString(),
                ProductCompany = company != null ? company.Company : null,
                ProductUrl = null
            };
        }
    }
}
