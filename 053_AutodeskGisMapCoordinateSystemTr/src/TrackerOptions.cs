using System;
using System.Collections.Generic;
using System.Linq;

using Autodesk.Gis.Map.Command;

namespace Autodesk.Gis.Map.CoordinateSystem.Tracker
{
    /// <summary>
    /// This class represents configuration options for the Coordinate System Tracker
    /// </summary>
    public class TrackerOptions
    {
        /// <summary>
        /// Constants used to read and write options from the registry
        /// </summary>
        private const string kKeyNameDisplayDescription = "DisplayDescription";
        private const string kKeyNameFormatDMS = "FormatDMS";
        private const string kKeyNameMgrsIncludeSquareID = "MgrsIncludeSquareID";
        private const string kKeyNameMgrsDigitizationPosition = "MgrsDigitizationPosition";
        private const string kKeyNameMgrsPrecisionLevel = "MgrsPrecisionLevel";
        private const string kKeyNameHistorySize = "CsHistorySize";
        private const string kKeyNameHistoryCsCodePrefix = "CsHistoryCsCode";

        //Constants used to read write tracker list CS options from tracker groups
        private const string kKeyNameTrackerListSize = "CsTrackerListSize";
        private const string kKeyNameCsTrackerListCsCodePrefix = "CsTrackerListCsCode";

        /// <summary>
        /// True if Lon/Lat values are formatted as DMS.
        /// </summary>
        private bool m_bFormatLonLatAsDMS;

        /// <summary>
        /// The tracker window that owns these options.
        /// </summary>
        private TrackerWindow m_parent;

        /// <summary>
        /// Storage used to persist the options.
        /// </summary>
        private Storage m_pStorage;

        /// <summary>
        /// Position at which coordinates are digitized.
        /// </summary>
        private int m_digitizationPosition = (int)enumCoordinatePosition.eCenterPosition;

        /// <summary>
        /// Precision level for MGRS values.
        /// </summary>
        private enumMrgsPrecisionLevel m_mgrsPrecisionLevel = enumMrgsPrecisionLevel.Precision1Meter;

        /// <summary>
        /// True if the descriptions should be displayed in the JOB File Coordinate Systems drop-down list.
        /// </summary>
        private bool m_bDisplayCoordinateSystemDescription = true;

        /// <summary>
        /// Set to true if we want the full id.
        /// </summary>
        private bool m_bIncludeMgrsGridAndSquareID = true;

        /// <summary>
        /// Constructor to create an instance of the TrackerOptions class.
        /// </summary>
        /// <param name="parent">The tracker window that owns the options</param>
        public TrackerOptions(TrackerWindow parent)
        {
            m_parent = parent;
        }

        /// <summary>
        /// Constructor to create an instance of the TrackerOptions class
        /// based on another instance.
        /// </summary>
        /// <param name="source"></param>
        public TrackerOptions(TrackerOptions source)
        {
            m_bDisplayCoordinateSystemDescription = source.m_bDisplayCoordinateSystemDescription;
            m_bFormatLonLatAsDMS = source.m_bFormatLonLatAsDMS;
            m_bIncludeMgrsGridAndSquareID = source.m_bIncludeMgrsGridAndSquareID;
            m_digitizationPosition = source.m_digitizationPosition;
            m_mgrsPrecisionLevel = source.m_mgrsPrecisionLevel;
            // The parent reference is shared, not copied; storage is not copied either and is
            // created lazily on the new instance.
            m_parent = source.m_parent;
        }

        #region Public properties

        /// <summary>
        /// Adjust digitizing position of coordinates
        /// </summary>
        public int DigitizationPosition
        {
            get { return m_digitizationPosition; }
            set { m_digitizationPosition = value; }
        }

        /// <summary>
        /// Code representing desired level of precision for MGRS fields
        /// </summary>
        public enumMrgsPrecisionLevel MrgsPrecisionLevel
        {
            get { return m_mgrsPrecisionLevel; }
            set { m_mgrsPrecisionLevel = value; }
        }
        
        /// <summary>
        /// Enable toggle for displaying JOB File Coordinate Systems as codes or codes 
        /// and descriptions
        /// </summary>
        public bool DisplayCoordinateSystemDescription
        {
            get { return m_bDisplayCoordinateSystemDescription; }
            set { m_bDisplayCoordinateSystemDescription = value; }
        }

        /// <summary>
        /// Enable toggle for formatting Lon/Lat values as DMS
        /// </summary>
        public bool FormatLonLatAsDMS
        {
            get { return m_bFormatLonLatAsDMS; }
            set { m_bFormatLonLatAsDMS = value; }
        }

        /// <summary>
        /// Enable toggle to include grid and square ID in MGRS field
        /// </summary>
        public bool IncludeMgrsGridAndSquareID
        {
            get { return m_bIncludeMgrsGridAndSquareID; }
            set { m_bIncludeMgrsGridAndSquareID = value; }
        }
        #endregion      

        /// <summary>
        /// Storage used to read and write the options, created on first use
        /// </summary>
        private Storage Storage
        {
            get
            {
                if (m_pStorage == null)
                {
                    // The storage is keyed by the tracker command name. The type is picked by its
                    // numeric value because the enum member is not named here.
                    m_pStorage = new Storage(Commands.GetMapCsTrackerCommandName(), (Storage.StorageType)3);
                }

                return m_pStorage;
            }
        }

        #region Equality
        /// <summary>
        /// Equality compares only the five option values; parent and storage are ignored.
        /// </summary>
        public static bool operator ==(TrackerOptions left, TrackerOptions right)
        {
            if (object.ReferenceEquals(left, right))
            {
                return true;
            }

            if ((object)left == null || (object)right == null)
            {
                return false;
            }

            if (left.GetType() != right.GetType())
            {
                return false;
            }

            return left.m_bDisplayCoordinateSystemDescription == right.m_bDisplayCoordinateSystemDescription &&
                   left.m_bFormatLonLatAsDMS == right.m_bFormatLonLatAsDMS &&
                   left.m_bIncludeMgrsGridAndSquareID == right.m_bIncludeMgrsGridAndSquareID &&
                   left.m_digitizationPosition == right.m_digitizationPosition &&
                   left.m_mgrsPrecisionLevel == right.m_mgrsPrecisionLevel;
        }

        public static bool operator !=(TrackerOptions left, TrackerOptions right)
        {
            return !(left == right);
        }

        public override bool Equals(object obj)
        {
            // A non-TrackerOptions argument throws InvalidCastException, while null compares as
            // not equal.
            return this == (TrackerOptions)obj;
        }

        public override int GetHashCode()
        {
            // The hash is based on the five option values compared by equality.
            unchecked
            {
                int hash = 17;
                hash = hash * 31 + m_bDisplayCoordinateSystemDescription.GetHashCode();
                hash = hash * 31 + m_bFormatLonLatAsDMS.GetHashCode();
                hash = hash * 31 + m_bIncludeMgrsGridAndSquareID.GetHashCode();
                hash = hash * 31 + m_digitizationPosition.GetHashCode();
                hash = hash * 31 + m_mgrsPrecisionLevel.GetHashCode();
                return hash;
            }
        }
        #endregion
 
        #region Save and Read options
        /// <summary>
        /// Save the current settings to the Registry Storage
        /// </summary>
        public void Save()
        {
            Storage.Set(kKeyNameDisplayDescription, DisplayCoordinateSystemDescription);
            Storage.Set(kKeyNameFormatDMS, FormatLonLatAsDMS);
            Storage.Set(kKeyNameMgrsIncludeSquareID, IncludeMgrsGridAndSquareID);
            Storage.Set(kKeyNameMgrsPrecisionLevel, (short)MrgsPrecisionLevel);
            Storage.Set(kKeyNameMgrsDigitizationPosition, (short)DigitizationPosition);

            // Save the history of recently used coordinate systems.
            Storage.Set(kKeyNameHistorySize, (short)m_parent.QueueRecentCs.Count);

            for (int i = 0; i < m_parent.QueueRecentCs.Count; i++)
            {
                SearchableCs cs = m_parent.QueueRecentCs.ElementAt(i);
                // Codes are stored under numbered keys, for example CsHistoryCsCode0 and
                // CsHistoryCsCode1, in queue order from oldest to newest.
                Storage.Set(kKeyNameHistoryCsCodePrefix + i.ToString(), cs.Code);
            }

            SaveAllTrackerGroupCs();
        }

        /// <summary>
        /// Save all the tracker group cs options to Registry Storage
        /// </summary>
        public void SaveAllTrackerGroupCs()
        {
            Storage.Set(kKeyNameTrackerListSize, (short)m_parent.ListCsTrackerGroup.Count);

            for (int i = 0; i < m_parent.ListCsTrackerGroup.Count; i++)
            {
                TrackerControlsGroup trackerGroup = m_parent.ListCsTrackerGroup.ElementAt(i);
                // This saves whatever text is in the code control, so an unfinished entry is
                // persisted as it stands.
                Storage.Set(kKeyNameCsTrackerListCsCodePrefix + i.ToString(), trackerGroup.CsCodeControl.Text);
            }

            // Flushing is done only here, so Save relies on this call to write the history and
            // options as well.
            Storage.FlushRegistryStorage();
        }

        /// <summary>
        /// Read the coordinate system codes of all tracker groups from Registry Storage
        /// </summary>
        /// <param name="listTrackerGroupCs">Codes of the tracker group coordinate systems</param>
        public void ReadAllTrackerGroupCs(out List<string> listTrackerGroupCs)
        {
            listTrackerGroupCs = new List<string>();

            try
            {
                // If a count key is missing, an exception leaves the list with whatever codes were
                // read before it.
                short count = Storage.GetInt(kKeyNameTrackerListSize);

                for (int i = 0; i < count; i++)
                {
                    string csCode = Storage.GetString(kKeyNameCsTrackerListCsCodePrefix + i.ToString());
                    listTrackerGroupCs.Add(csCode);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Read the settings from the Registry Storage
        /// </summary>
        /// <param name="listRecentCs">Codes of the recently used coordinate systems</param>
        /// <param name="listTrackerGroupCs">Codes of the tracker group coordinate systems</param>
        public void Read(out List<string> listRecentCs, out List<string> listTrackerGroupCs)
        {
            // If reading fails partway, the options read up to that point are kept and
            // listTrackerGroupCs may be left null, so callers must handle null.
            listRecentCs = null;
            listTrackerGroupCs = null;

            try
            {
                listRecentCs = new List<string>();

                DisplayCoordinateSystemDescription = Storage.GetBool(kKeyNameDisplayDescription);
                FormatLonLatAsDMS = Storage.GetBool(kKeyNameFormatDMS);
                IncludeMgrsGridAndSquareID = Storage.GetBool(kKeyNameMgrsIncludeSquareID);
                MrgsPrecisionLevel = (enumMrgsPrecisionLevel)Storage.GetInt(kKeyNameMgrsPrecisionLevel);
                // Stored values are not range-checked, so an unknown precision or position is
                // passed on as it is.
                DigitizationPosition = Storage.GetInt(kKeyNameMgrsDigitizationPosition);

                short count = Storage.GetInt(kKeyNameHistorySize);

                for (int i = 0; i < count; i++)
                {
                    string csCode = Storage.GetString(kKeyNameHistoryCsCodePrefix + i.ToString());
                    listRecentCs.Add(csCode);
                }

                ReadAllTrackerGroupCs(out listTrackerGroupCs);
            }
            catch (Exception)
            {
            }
        }

        #endregion
    }
}
