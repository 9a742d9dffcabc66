namespace Autodesk.Gis.Map.Shared {
    /// <summary>
    /// Static collection of APi's not in Map Expression UI 
    /// </summary>
    public sealed class AcMapSharedUtils {
        private AcMapSharedUtils() {
        }
        
        /// <summary>
        /// Creates the text form a rectangle that can be parsed by <see cref="Autodesk.Gis.Map.Shared.AcMapSharedUtils.FormBoundsFromText"/>
        /// </summary>
        /// <param name="rect">a rectangle by the left, top, width, and height can be good positive values</param>
        /// <returns>a text description of the rect</returns>
        public static string FormBoundsToText(System.Drawing.Rectangle rect) {
            // Rectangle.IsEmpty is true only when X, Y, Width and Height are all zero, so a
            // rectangle with zero or negative size still produces text here, which
            // FormBoundsFromText then rejects.
            if (!rect.IsEmpty) {
                // Invariant culture keeps the digits, minus sign and comma separators the same
                // whatever the user's locale, so the text parses back on any machine. Example:
                // {-1280,0,800,600}.
                return @"{" + rect.Left.ToString(System.Globalization.NumberFormatInfo.InvariantInfo) + "," + rect.Top.ToString(System.Globalization.NumberFormatInfo.InvariantInfo) + "," + rect.Width.ToString(System.Globalization.NumberFormatInfo.InvariantInfo) + "," + rect.Height.ToString(System.Globalization.NumberFormatInfo.InvariantInfo) + "}";
            }
            return "";
        }
        /// <summary>
        /// Attempt to parse the text as a rectangle.
        /// The correct format is {int32,int32,int32,int32} where the width and height positive
        /// </summary>
        /// <param name="txt">the formatted text</param>
        /// <returns>a positive integer rectangle <see cref="P:System.Drawing.Rectangle.IsEmpty"/> is true if the format is bad.</returns>
        public static System.Drawing.Rectangle FormBoundsFromText(string txt) {
            if (txt == null || txt.Length == 0)
                return System.Drawing.Rectangle.Empty;
            // Left and top accept digits and '-', while width and height accept digits only. The
            // pattern is not anchored, so text around the first {...} is ignored.
            System.Text.RegularExpressions.Regex pattern = new System.Text.RegularExpressions.Regex(@"\{([\d-]*),([\d-]*),([\d]*),([\d]*)\}");
            System.Text.RegularExpressions.Match firstMatch = pattern.Match(txt);
            System.Drawing.Rectangle bounds = System.Drawing.Rectangle.Empty;
            int groupNbr = 0;
            int numberText = 0;
            // Group 0 is the whole match. Groups 1 to 4 are left, top, width and height in that
            // order.
            if (firstMatch.Success && firstMatch.Groups.Count > 1) {
                foreach (System.Text.RegularExpressions.Group aGroup in firstMatch.Groups) {
                    // Groups of this pattern succeed even on an empty capture. An empty field, a
                    // misplaced '-' or a value beyond Int32 range makes TryParse fail, and the
                    // whole result is Empty.
                    if (aGroup.Success) {
                    switch (groupNbr) 
{
                    case 0: 
                        break;
                    case 1: 
                        if (!int.TryParse(aGroup.Value.ToString(), out numberText)) {
                            return System.Drawing.Rectangle.Empty;
                        } else {
                            bounds.X = numberText;
                        }
                        break;
                    case 2: 
                        if (!int.TryParse(aGroup.Value.ToString(), out numberText)) {
                            return System.Drawing.Rectangle.Empty;
                        } else {
                            bounds.Y = numberText;
                        }
                        break;
                    case 3: 
                        // Zero width is rejected, so any rectangle this method returns is never
                        // empty.
                        if (!int.TryParse(aGroup.Value.ToString(), out numberText) || numberText <= 0) {
                            return System.Drawing.Rectangle.Empty;
                        } else {
                            bounds.Width = numberText;
                        }
                        break;
                    case 4: 
                        if (!int.TryParse(aGroup.Value.ToString(), out numberText) || numberText <= 0) {
                            return System.Drawing.Rectangle.Empty;
                        } else {
                            bounds.Height = numberText;
                        }
                        break;
                }
                    groupNbr++;
                    }
                }
            }
            return bounds;
        }
        /// <summary>
        /// WinForms does not like the form bounds to be off the current 
        /// display, but AutoCAD or the OS often moves this. So this patches up 
        /// the enough on a display that is best to ensure that it is on at least 
        /// 1 display and will be usable.
        /// </summary>
        /// <param name="form">the form to be upright</param>
        /// <param name="bounds">The current desired bounds of the the form</param>
        public static void RestoreBounds(System.Windows.Forms.Form form, System.Drawing.Rectangle bounds) {
            // Empty bounds mean nothing was stored, and the form keeps its current placement.
            if (bounds.IsEmpty) {
                return;
            }
            // The primary screen is the fallback when the bounds overlap no screen.
            System.Windows.Forms.Screen moveToScreen = System.Windows.Forms.Screen.PrimaryScreen;
            foreach (System.Windows.Forms.Screen aScreen in System.Windows.Forms.Screen.AllScreens) {
                System.Drawing.Rectangle targetScreenBounds = aScreen.Bounds;
                // This picks the screen sharing the largest overlap area with the bounds.
                // Intersect returns Empty for no overlap, so that area counts as zero. Ties keep
                // the screen found first.
                if (targetScreenBounds.IntersectsWith(bounds) && ((System.Drawing.Rectangle.Intersect(targetScreenBounds, bounds).Height * System.Drawing.Rectangle.Intersect(targetScreenBounds, bounds).Width) > (System.Drawing.Rectangle.Intersect(moveToScreen.Bounds, bounds).Height * System.Drawing.Rectangle.Intersect(moveToScreen.Bounds, bounds).Width))) {
                    moveToScreen = aScreen;
                }
            }
            System.Drawing.Rectangle currentScreenBounds = moveToScreen.Bounds;
            int x = bounds.X;
            int y = bounds.Y;
            // The right and bottom checks run before the left and top ones, so a form larger than
            // the screen ends up aligned to its left or top edge. Example: screen 0..1920, X=1800,
            // Width=400 gives x=1520.
            if (bounds.Right > currentScreenBounds.Right) {
                x = currentScreenBounds.Right - bounds.Width;
            }
            if (bounds.X < currentScreenBounds.Left) {
                x = currentScreenBounds.Left;
            }
            if (bounds.Bottom > currentScreenBounds.Bottom) {
                y = currentScreenBounds.Bottom - bounds.Height;
            }
            if (bounds.Y < currentScreenBounds.Top) {
                y = currentScreenBounds.Top;
            }
            form.Location = (new System.Drawing.Point(x, y));
            // Only the location is clamped. The stored size is applied as is.
            form.Width = bounds.Width;
            form.Height = bounds.Height;
        }

        #region Application Config Settings Helper Methods

        /// <summary>
        /// Get Application setup key value
        /// with the application registry path used to place the section
        /// </summary>
        /// <param name="keyName">keyName</param>
        /// <returns>key value</returns>
        public static string GetSetupKey(string keyName) {
            return GetSetupKey("", keyName);
        }

        /// <summary>
        /// Get the application setup key value
        /// with the application registry path used to place the section
        /// </summary>
        /// <param name="subSection">sub section</param>
        /// <param name="keyName">keyName</param>
        /// <returns>key value</returns>
        public static string GetSetupKey(string subSection, string keyName) {
            // "" is returned when the profile, subsection or key is missing, or when any exception
            // is thrown.
            string keyValue = "";
            // Look for the required pair 
            try {

                Autodesk.AutoCAD.ApplicationServices.IConfigurationSection configSetting = Autodesk.AutoCAD.ApplicationServices.Application.UserConfigurationManager.OpenCurrentProfile();
                if (configSetting != null) {

                    if (!string.IsNullOrEmpty(subSection)) {
                        if (!configSetting.ContainsSubsection(subSection)) {
                            // Even a read creates the subsection if it is absent.
                            configSetting.CreateSubsection(subSection);
                        }
                        Autodesk.AutoCAD.ApplicationServices.IConfigurationSection autocadSection = configSetting.OpenSubsection(subSection);
                        if (autocadSection != null) {
                            object objKeyValue = autocadSection.ReadProperty(keyName, "");
                            if (objKeyValue != null)
                                keyValue = objKeyValue.ToString();
                            // The subsection is closed before its parent profile section.
                            autocadSection.Close();
                        }
                    }
                    else {
                        object objKeyValue = configSetting.ReadProperty(keyName, "");
                        if (objKeyValue != null)
                            keyValue = objKeyValue.ToString();
                    }

                    configSetting.Close();
                }

            }
            catch (System.Exception) {
            }
            return keyValue;
        }
        
        /// <summary>
        /// Set the application setup key value
        /// with the application registry path used to place the section
        /// </summary>
        /// <param name="keyName">key name</param>
        /// <param name="keyValue">key value</param>
        public static void SetSetupKey(string keyName, string keyValue) {
            SetSetupKey("", keyName, keyValue);
        }

        /// <summary>
        /// Set the application setup key value
        /// with the application registry path used to place the section
        /// </summary>
        /// <param name="subSection">sub section</param>
        /// <param name="keyName">key name</param>
        /// <param name="keyValue">key value</param>
        public static void SetSetupKey(string subSection, string keyName, string keyValue) {
            // Write the required pair 
            try {
                Autodesk.AutoCAD.ApplicationServices.IConfigurationSection configSetting = Autodesk.AutoCAD.ApplicationServices.Application.UserConfigurationManager.OpenCurrentProfile();
                if (configSetting != null) {

                    // A null or empty subsection reads from, or writes to, the profile root.
                    if (!string.IsNullOrEmpty(subSection)) {
                        if (!configSetting.ContainsSubsection(subSection))
                            configSetting.CreateSubsection(subSection);

                        Autodesk.AutoCAD.ApplicationServices.IConfigurationSection autocadSection = configSetting.OpenSubsection(subSection);
                        if (autocadSection != null) {
                            autocadSection.WriteProperty(keyName, keyValue);
                            autocadSection.Close();
                        }
                    }
                    else {
                        configSetting.WriteProperty(keyName, keyValue);
                    }

                    configSetting.Close();
                }
            }
            catch (System.Exception) {
            }

        }

        #endregion Application Config Settings Helper Methods
    /// <summary>
    /// Gets the user specified community/help path to help.chm file if specified by the user .
    /// </summary>
    public static string UserSpecifiedHelpFile {
            get {
                return global::AcMapUtil.GetContextHelpFile();
            }
        }
    ///<summary>
    ///Gets called for F1 help
    ///</summary>
    ///<param name='contextHelpID'>context help id, windows forms F1 help calls this</param>
    public static void InvokeHelp(string contextHelpID) {
        Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, contextHelpID);
    }
    }
}
