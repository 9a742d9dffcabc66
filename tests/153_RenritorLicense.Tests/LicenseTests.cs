/*
 * Checks that the license manager refuses every licence it lists, on a first and on a repeated
 * request, and keeps none of them. It also checks that ErrorMessageParser turns known codes into
 * fixed messages and unknown ones into a general message ending in the number.
 */
using Renritor.License;
using Xunit;

namespace Renritor.License.Tests
{
    /// <summary>The licence check stays in force: the bridge refuses; the logic behind it is called directly.</summary>
    public class LicenseTests
    {
        [Fact]
        public void NoLicenceIsBorrowedAndARefusalIsNotCached()
        {
            LicenseManager manager = LicenseManager.Instance();
            foreach (FeatureName feature in manager.AdLMLicenses)
            {
                Assert.Null(manager.GetTBLicense(feature));
                // The second call must refuse again rather than find a cached result, and
                // TBLicenses stays empty at the end.
                Assert.Null(manager.GetTBLicense(feature));
            }
            Assert.Empty(manager.TBLicenses);
        }

        [Fact]
        public void ErrorCodesBecomeTheirMessagesAndUnknownCodesShowTheirNumber()
        {
            Assert.Equal("无法获取安装路径", ErrorMessageParser.Parser(1002));
            Assert.Equal("注册成功", ErrorMessageParser.Parser(0));
            // 1006 gets the same fallback text as 42, so it counts as an unknown code.
            Assert.Equal("操作加密锁时发生未知错误 1006", ErrorMessageParser.Parser(1006));
            Assert.Equal("操作加密锁时发生未知错误 42", ErrorMessageParser.Parser(42));
        }
    }
}
