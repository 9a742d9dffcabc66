/*
 * Makes LicenseUtilities non-instantiable through a private constructor.
 */
namespace Renritor.License
{
    internal partial class LicenseUtilities
    {
        private LicenseUtilities()
        {
        }
    }   //class
}   //namespace
