using System;

using Renritor.Settings;

namespace Renritor.Map.Gws
{
    /// <summary>
    /// Handle GWS (Drawing Organizer) modification settings.
    /// </summary>
    public partial class GwsModificationSettings : IDisposable
    {

        private Disk _renritorSettings; 
        private bool _suppressFinalize;
        private unsafe AutoCAD.NativeAutoCadHandle* _autocadPrefs;

        //Const Strings
        private const string renritorSectionName = "Renritor";
        private const string autocadCrosshairCursor = "AutoCADCrosshairCursor";
        private const string renritorCrosshairCursor = "RenritorCrosshairCursor";
        private const string propertlyShutdownKeyName = "ProperlyShutdown";
        
        //Const Ints
        private const int standardCrosshairCursor = 0;
        /// <summary>
        /// This size is stored as the Renritor crosshair value when none exists yet.
        /// </summary>
        private const int renritorCrosshairCursorSize = 65535;

        ~GwsModificationSettings()
        {
            Dispose(false);
        }

        /// <summary>
        /// Set Renritor related settings.
        /// </summary>
        public void SetRenritorSettings()
        {
            // The flag stays false while Renritor settings are in force. SetAutoCADSettings writes
            // true, so reading false later means that step never ran.
            SetProperShutdown(false);

            // The current size is saved as the AutoCAD value before the stored Renritor size is
            // applied. In the reverse order the Renritor size would be saved as the AutoCAD value.
            setAutoCADCrosshairCursor();
            setRenritorCrosshairCursorFromStore();
        }

        /// <summary>
        /// Set AutoCAD default settings.
        /// </summary>
        public void SetAutoCADSettings()
        {
            SetProperShutdown(true);

            // This mirrors SetRenritorSettings: the Renritor size is saved first, then the stored
            // AutoCAD size is applied.
            setRenritorCrosshairCursor();
            setAutoCADCrosshairCursorFromStore();
        }

        /// <summary>
        /// Set Renritor proper shutdown operation.
        /// </summary>
        public void SetProperShutdown(bool wasShutdownProperly)
        {
            // Stored as "True" or "False", which Boolean.TryParse in GetProperShutdown reads back.
            _renritorSettings[renritorSectionName, propertlyShutdownKeyName, Dependency.Computer] = wasShutdownProperly.ToString();
        }

        /// <summary>
        /// Get value of proper shutdown operation.
        /// </summary>
        /// <returns></returns>
        public bool GetProperShutdown()
        {
            string value = null;
            bool result = false;
            value = _renritorSettings[renritorSectionName, propertlyShutdownKeyName, Dependency.Computer];
            if (!String.IsNullOrEmpty(value))
            {
                // A missing, empty or unparsable value gives false.
                Boolean.TryParse(value, out result);
            }

            return result;
        }

        #region service methods
        
        #region AutoCAD/Renritor crosshair data

        /// <summary>
        /// Store the current crosshair size as the AutoCAD setting.
        /// </summary>
        private void setAutoCADCrosshairCursor()
        {
            setCrosshairCursor(autocadCrosshairCursor);
        }
        /// <summary>
        /// Store the current crosshair size as the Renritor setting.
        /// </summary>
        private void setRenritorCrosshairCursor()
        {
            setCrosshairCursor(renritorCrosshairCursor);
        }

        private void setAutoCADCrosshairCursorFromStore()
        {
            setCrosshairCursorFromStore(autocadCrosshairCursor);
        }
        private void setRenritorCrosshairCursorFromStore()
        {
            setCrosshairCursorFromStore(renritorCrosshairCursor);
        }

        /// <summary>
        /// If no settings already exist, then getCrosshairCursory and set the appropriate value in settings.
        /// </summary>
        private void CaptureOrCreateSettings()
        {
            int setting;

            // -1 means nothing is stored under this key.
            setting = getCrosshairCursor(autocadCrosshairCursor);
            
            //CROSSHAIR CURSOR SETTINGS: 0 for standard Crosshair Cursor settings, 65535 for Renritor Cursor settings
            if (setting == -1)
                setCrosshairCursor(autocadCrosshairCursor);

            setting = getCrosshairCursor(renritorCrosshairCursor);

            // A missing Renritor size defaults to 65535, not to the current crosshair size.
            if (setting == -1)
                _renritorSettings[renritorSectionName, renritorCrosshairCursor, Dependency.Computer] = renritorCrosshairCursorSize.ToString();
        
            string shutdownValue = _renritorSettings[renritorSectionName, propertlyShutdownKeyName, Dependency.Computer];
            if (String.IsNullOrEmpty(shutdownValue))
            {
                // A missing shutdown flag starts as true.
                _renritorSettings[renritorSectionName, propertlyShutdownKeyName, Dependency.Computer] = Boolean.TrueString;

            }
        }

        private void setCrosshairCursor(String key)
        {
            //Get the current crosshair size
            int settingValue = GetCurrentCrosshairSize();

            //Push into Renritor.settings
            _renritorSettings[renritorSectionName, key, Dependency.Computer] = settingValue.ToString();
        }

        private int getCrosshairCursor(String key)
        {
            string setting = null;
            setting = _renritorSettings[renritorSectionName, key, Dependency.Computer];

            // -1 is kept only for a missing or empty value. TryParse sets size to 0 on failure, so
            // text such as "abc" gives 0.
            int size = -1;
            if(!String.IsNullOrEmpty(setting))
            {
                Int32.TryParse(setting, out size);
            }

            return size;
        }

        //Get setting from settings.
        private void setCrosshairCursorFromStore(String key)
        {
            int size = getCrosshairCursor(key);

            //Apply the stored crosshair size.
            SetCurrentCrosshairSize(size);
        }

        #endregion

        #endregion

        #region IDisposable Members

        private void DisposeExplicit()
        {
            ReleaseSettings(true);
        }

        private void DisposeFinal()
        {
            ReleaseSettings(false);
        }

        protected virtual void Dispose(bool isExplicit)
        {
            // Both paths go through ReleaseSettings, which the flag tells whether disposal was
            // explicit.
            if (isExplicit)
                DisposeExplicit();
            else
                DisposeFinal();
        }

        public void Dispose()
        {
            Dispose(true);

            GC.SuppressFinalize(this);
        }

        #endregion
    }
}
