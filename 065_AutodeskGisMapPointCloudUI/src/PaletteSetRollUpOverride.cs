using System;
using System.Linq;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    /// <summary>
    /// overrides the autorollup behavior of a palette until this object is disposed.
    /// </summary>
    public class PaletteSetRollUpOverride : IDisposable
    {
        private Autodesk.AutoCAD.Windows.PaletteSet m_ps;
        private bool m_bOldAutoRollUp;

        /// <summary>
        /// Construct an object to suspend autorollup for a palette. You should set this object up and then ensure that it is disposed in a
        /// finally block.
        /// 
        /// When this object is constructed any visible palette that is auto-roll-up is temporarily disabled from this behavior.
        /// </summary>
        /// <param name="ps">the palette set</param>
        public PaletteSetRollUpOverride(Autodesk.AutoCAD.Windows.PaletteSet ps)
        {
            m_ps = ps;
            // The previous value is kept so Dispose can restore it. Auto roll-up is only switched
            // off, never switched on, here.
            m_bOldAutoRollUp = ps.AutoRollUp;
            if ( m_bOldAutoRollUp )
            {
                m_ps.AutoRollUp = false;
            }
        }

        /// <summary>
        /// Construct an object to override autorollup for a palette. You should set this object up and then ensure that it is disposed in a
        /// finally block. 
        /// 
        /// When this object is disposed the AutoRollUp property of the palette is reset to its previous state.
        /// </summary>
        /// <param name="ps">the palette set</param>
        /// <param name="bAutoRollUp">new value of the AutoRollUp flag</param>
        public PaletteSetRollUpOverride(Autodesk.AutoCAD.Windows.PaletteSet ps, bool bAutoRollUp)
        {
            m_ps = ps;
            m_bOldAutoRollUp = ps.AutoRollUp;
            // Unlike the other constructor, this one always writes the new value, even when it is
            // the same as the old one.
            m_ps.AutoRollUp = bAutoRollUp;
        }

        #region IDisposable Members

        /// <summary>
        /// Resets the autorollup behavior of the palette set.
        /// </summary>
        void IDisposable.Dispose()
        {
            // Explicit implementation: it is reached only through IDisposable, such as a using
            // block. The flag is written back only if it differs from the saved value.
            if (m_ps.AutoRollUp != m_bOldAutoRollUp)
            {
                m_ps.AutoRollUp = m_bOldAutoRollUp;
            }
            // Set the RolledUp property to false to make sure palette shows up again after roll up overridden.
            m_ps.RolledUp = false;
        }

        #endregion
    }
}
