/*
 * Supplies localized license and installer message strings through one shared AppResource object.
 * Instance() creates that object on its first call, and the constructor binds a ResourceManager to
 * the "LicenseManager.LicenseManager" resources embedded in the executing assembly. Each property
 * looks up the resource key with its own name each time it is read. The text therefore follows the
 * thread's current UI culture at the time of the read. ErrorMessageParser reads these strings
 * through Instance() to turn error codes into messages.
 */
namespace Renritor.License
{
    using System.Resources;
    using System.Globalization;
    using System.ComponentModel;
    using System.Reflection;

    /// <summary>
    /// 项目程序资源类，提供本地化支持
    /// </summary>
    public sealed class AppResource
    {
        //区域信息实例
        private CultureInfo _cultureInfo;
        //资源实例
        private ResourceManager _resMan;

        /// <summary>
        /// Stays null until the first Instance() call; every later call returns the object stored
        /// here.
        /// </summary>
        private static AppResource _resource = null;

        /// <summary>
        /// 构造函数，初始化 ResourceManager 实例
        /// </summary>
        private AppResource()
        {
            // The base name must match the manifest name of an embedded .resources file in this
            // assembly. Otherwise the getters throw MissingManifestResourceException when they
            // look up a string.
            _resMan = new ResourceManager("LicenseManager.LicenseManager",
                Assembly.GetExecutingAssembly());
        }

        /// <summary>
        /// 获取实例方法
        /// </summary>
        /// <returns></returns>
        public static AppResource Instance()
        {
            // The ResourceManager is built here, on the first request for a string, not when the
            // class loads.
            if (_resource == null)
            {
                _resource = new AppResource();
            }

            return _resource;
        }

        #region 加密锁注册程序资源定义
        /// <summary>
        /// 标准版
        /// </summary>
        public string LicenseUNREG
        {
            // GetString checks the current UI culture and then falls back to the neutral
            // resources; it returns null if no resource set has the key.
            get { return this._resMan.GetString("LicenseUNREG"); }
        }

        /// <summary>
        /// 教育版
        /// </summary>
        public string LicenseEDU
        {
            get { return this._resMan.GetString("LicenseEDU"); }
        }

        /// <summary>
        /// 紧急修复版
        /// </summary>
        public string LicenseEMR
        {
            get { return this._resMan.GetString("LicenseEMR"); }
        }

        /// <summary>
        /// 非常功能测试版
        /// </summary>
        public string LicenseNFR
        {
            get { return this._resMan.GetString("LicenseNFR"); }
        }
        #endregion

        #region 安装程序资源定义
        /// <summary>
        /// 无法获取加密锁注册信息
        /// </summary>
        public string GetRegistryRootFailed
        {
            get { return this._resMan.GetString("GetRegistryRootFailed"); }
        }

        /// <summary>
        /// 无法获取安装路径
        /// </summary>
        public string GetInstLocationFailed
        {
            get { return this._resMan.GetString("GetInstLocationFailed"); }
        }

        /// <summary>
        /// 无法获取资源文件命名空间
        /// </summary>
        public string GetResPathFailed
        {
            get { return this._resMan.GetString("GetResPathFailed"); }
        }

        /// <summary>
        /// LicObject 加密锁加密接口对象为null
        /// </summary>
        public string LicObjectNull
        {
            get { return this._resMan.GetString("LicObjectNull"); }
        }

        /// <summary>
        /// MgLicObject 加密锁管理接口对象为null
        /// </summary>
        public string MgLicObjectNull
        {
            get { return this._resMan.GetString("MgLicObjectNull"); }
        }

        /// <summary>
        /// 操作加密锁时发生未知错误
        /// </summary>
        public string AdLMFailed_0
        {
            // Used as a format string: ErrorMessageParser passes any code it has no case for as
            // the single format argument.
            get { return this._resMan.GetString("AdLMFailed_0"); }
        }
        #endregion

        #region 更新程序资源定义
        /// <summary>
        /// 注册成功
        /// </summary>
        public string LiceseSucceed
        {
            get { return this._resMan.GetString("LiceseSucceed"); }
        }
        #endregion

        #region 加密锁读取注册表资源定义
        /// <summary>
        /// 读取指定的Key下的字符串值失败
        /// </summary>
        public string ReadRegistryStringFailed_0
        {
            get { return this._resMan.GetString("ReadRegistryStringFailed_0"); }
        }
        #endregion

        #region 加密锁提示资源定义
        /// <summary>
        /// 功能暂不可用 Unsupported functionality
        /// </summary>
        public string UnsupportedFunctionality
        {
            get { return this._resMan.GetString("UnsupportedFunctionality"); }
        }
        #endregion
    }
}
