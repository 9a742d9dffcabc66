/*
 * Provides a user control that can be built only when the running product is Web. It keeps a
 * name-to-value map of viewer parameters and attaches a web GUI object created with a reference to
 * the control.
 */
using System.Collections.Generic;
using Renritor.Forms;
using Renritor.Forms.Ui.Interfaces;
using Renritor.Config;

namespace Renritor.Plot.Web.Components
{
    /// <summary>
    /// Viewer user control'unu
    /// </summary>
    public class PltDWFViewerControl : UserControl
    {
        #region field and class constructor

        private readonly Dictionary<string, string> parameters;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Constructor
        /// </summary>
        public PltDWFViewerControl()
        {
            // Any other product makes construction throw NotImplementedException before any
            // component setup.
            if ( ProductInfo.CurrentlyRunning != Product.Web )
            {
                throw new System.NotImplementedException( "This control supports only Web!" );
            }

            InitializeComponent();

            // The dictionary is created before the web GUI object receives this control.
            this.parameters = new Dictionary<string, string>();
            this.Gui = new PltDWFViewerWeb( this );
        }

        #endregion

        #region public methods

        /// <summary>
        /// Viewerin parametrelerini setle
        /// </summary>
        /// <param name="paramName">Param ismi</param>
        /// <param name="value">Param'ın değeri</param>
        public void SetParameter( string paramName, string value )
        {
            // Adding a name that already exists would throw, so an existing entry is overwritten
            // instead, and the last value set for a name wins.
            if ( this.parameters.ContainsKey( paramName ) )
            {
                this.parameters[paramName] = value;
            }
            else
            {
                this.parameters.Add( paramName, value );
            }
        }

        #endregion

        #region public method/members

        /// <summary>
        /// Viewer parametreleri
        /// </summary>
        internal Dictionary<string, string> Parameters
        {
            get
            {
                // The same dictionary is returned, not a copy, so later SetParameter calls show
                // through it.
                return this.parameters;
            }
        }

        #endregion

        #region component

        /// <summary>
        /// Kullanılan kaynakları serbest bırak
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Kontrolü kur
        /// </summary>
        private void InitializeComponent()
        {
            this.ContainerName = "PltDWFViewerControl";
        }

        #endregion
    }
}
