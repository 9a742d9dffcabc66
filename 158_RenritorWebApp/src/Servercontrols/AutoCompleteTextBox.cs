/*
 * A TextBox that writes an empty styled panel just before its own input element whenever it
 * renders, and turns off the browser's built-in autocomplete for the input. Private fields hold
 * the panel's styling with defaults, and the public properties expose them. The panel is built
 * fresh on each render from whatever values the properties hold at that moment, so changing a
 * property affects only later renders. The string setters skip null or empty input, so a default
 * can be replaced but never blanked out.
 */
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Renritor.Web.App.Servercontrols
{
    public class AutoCompleteTextBox : TextBox
    {
        //panel id
        private const string autoCompleteResultPanelID = "AutoCompleteResultPanel";

        //share some properties of the panel
        private string autoCompletePanelCssClass = "";

        /// <summary>
        /// Default used when no font size is set, since the setter ignores empty values.
        /// </summary>
        private string autoCompletePanelFontSize = "13px";

        private string autoCompletePanelFontFamily = "arial,sans-serif";

        private string autoCompletePanelZIndex = "1";

        private string autoCompletePanelPosition = "absolute";

        /// <summary>
        /// The panel is rendered hidden unless this is overridden, so it takes no visible space in
        /// the initial page.
        /// </summary>
        private string autoCompletePanelVisibility = "hidden";

        private BorderStyle autoCompletePanelBorderStyle = BorderStyle.Solid;

        private Unit autoCompletePanelBorderWidth = Unit.Pixel(1);

        private System.Drawing.Color autoCompletePanelBorderColor = System.Drawing.Color.Black;

        private System.Drawing.Color autoCompletePanelBackgroundColor = System.Drawing.Color.White;

        protected override void Render(HtmlTextWriter writer)
        {
            System.Web.UI.WebControls.Panel ACResultPanel = new System.Web.UI.WebControls.Panel();

            // Appending the ClientID gives each box its own panel, e.g. ClientID "ctl00_Search"
            // yields "AutoCompleteResultPanel_ctl00_Search".
            ACResultPanel.ID = "AutoCompleteResultPanel_" + ClientID;

            ACResultPanel.Style["font-size"] = AutoCompletePanelFontSize;

            ACResultPanel.Style["font-family"] = AutoCompletePanelFontFamily;

            ACResultPanel.Style["z-index"] = AutoCompletePanelZIndex;

            ACResultPanel.Style["position"] = AutoCompletePanelPosition;

            ACResultPanel.Style["visibility"] = AutoCompletePanelVisibility;

            ACResultPanel.BorderStyle = AutoCompletePanelBorderStyle;

            ACResultPanel.BorderWidth = AutoCompletePanelBorderWidth;

            ACResultPanel.BorderColor = AutoCompletePanelBorderColor;

            ACResultPanel.BackColor = AutoCompletePanelBackgroundColor;

            // An empty class is left unset, so no class is applied to the panel.
            if (!string.IsNullOrEmpty(AutoCompletePanelCssClass))
            {
                ACResultPanel.CssClass = AutoCompletePanelCssClass;
            }

            // The panel is written before the textbox, so in the markup it precedes the input
            // element.
            ACResultPanel.RenderControl(writer);
            // Set before base.Render so the emitted input reflects it; any AutoCompleteType
            // assigned by the page is overwritten on every render.
            AutoCompleteType = AutoCompleteType.Disabled; //to disable normal autocomplete
            base.Render(writer); //render the ACTextBox
        }

        #region Public Properties

        /// <summary>
        /// Returns only the constant prefix; the rendered panel ID adds an underscore and the
        /// ClientID.
        /// </summary>
        public string AutoCompleteResultPanelID
        {
            get
            {
                return autoCompleteResultPanelID;
            }
        }

        public string AutoCompletePanelCssClass
        {
            get
            {
                return autoCompletePanelCssClass;
            }

            set
            {
                // Null or empty input is ignored, so once a class is set it cannot be cleared back
                // to none through this property.
                if (!string.IsNullOrEmpty(value))
                {
                    autoCompletePanelCssClass = value;
                }
            }
        }

        public string AutoCompletePanelFontSize
        {
            get
            {
                return autoCompletePanelFontSize;
            }

            set
            {
                if (!string.IsNullOrEmpty(value))
                {
                    autoCompletePanelFontSize = value;
                }
            }
        }

        public string AutoCompletePanelFontFamily
        {
            get
            {
                return autoCompletePanelFontFamily;
            }

            set
            {
                if (!string.IsNullOrEmpty(value))
                {
                    autoCompletePanelFontFamily = value;
                }
            }
        }

        /// <summary>
        /// Unlike the string properties, the border and color setters assign any value without
        /// filtering.
        /// </summary>
        public BorderStyle AutoCompletePanelBorderStyle
        {
            get
            {
                return autoCompletePanelBorderStyle;
            }

            set
            {
                autoCompletePanelBorderStyle = value;
            }
        }

        public Unit AutoCompletePanelBorderWidth
        {
            get
            {
                return autoCompletePanelBorderWidth;
            }

            set
            {
                autoCompletePanelBorderWidth = value;
            }
        }

        public System.Drawing.Color AutoCompletePanelBorderColor
        {
            get
            {
                return autoCompletePanelBorderColor;
            }

            set
            {
                autoCompletePanelBorderColor = value;
            }
        }

        public string AutoCompletePanelZIndex
        {
            get
            {
                return autoCompletePanelZIndex;
            }

            // Stored as a string and copied as-is into the panel's inline z-index style, so any
            // non-empty text is accepted unchecked.
            set
            {
                if (!string.IsNullOrEmpty(value))
                {
                    autoCompletePanelZIndex = value;
                }
            }
        }

        public string AutoCompletePanelPosition
        {
            get
            {
                return autoCompletePanelPosition;
            }

            set
            {
                if (!string.IsNullOrEmpty(value))
                {
                    autoCompletePanelPosition = value;
                }
            }
        }

        /// <summary>
        /// The value is copied verbatim into the panel's inline visibility style.
        /// </summary>
        public string AutoCompletePanelVisibility
        {
            get
            {
                return autoCompletePanelVisibility;
            }

            set
            {
                if (!string.IsNullOrEmpty(value))
                {
                    autoCompletePanelVisibility = value;
                }
            }
        }

        public System.Drawing.Color AutoCompletePanelBackgroundColor
        {
            get
            {
                return autoCompletePanelBackgroundColor;
            }

            set
            {
                autoCompletePanelBackgroundColor = value;
            }
        }
        #endregion Public Properties
    }
}
