/*
 * Defines two comparable version records: Revision (major, minor, user) and FileVersion (major,
 * minor, incremental, user). Each keeps its parts in public Serialized* properties, and the
 * read-only counterparts return those same values, so any write to a Serialized* property changes
 * ordering at once. The comparison operators go through a private static Compare that handles a
 * null left side and otherwise defers to CompareTo. Either way, a null sorts below any instance.
 */
using System;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// The version of the program that last changed an element: major and minor release, and a
    /// user version that is 0 for shipped content and above 0 once the user changed it.
    /// </summary>
    public class Revision : IComparable
    {
        /// <summary>
        /// All parts stay 0, so this compares below any revision with a positive part.
        /// </summary>
        public Revision() { }

        public Revision(int major, int minor, int user)
        {
            SerializedMajorVersion = major;
            SerializedMinorVersion = minor;
            SerializedUserVersion = user;
        }

        /// <summary>
        /// A null source is tolerated and leaves 0.0.0 instead of throwing.
        /// </summary>
        public Revision(Revision source)
        {
            if (source != null)
            {
                SerializedMajorVersion = source.SerializedMajorVersion;
                SerializedMinorVersion = source.SerializedMinorVersion;
                SerializedUserVersion = source.SerializedUserVersion;
            }
        }

        /// <summary>The release a file format version stands for (2006 format: 16.2).</summary>
        public Revision(Version version)
            : this(version == Version.TwoThousandSix ? 16 : CustomizationSection.CurrMajorVer,
                   version == Version.TwoThousandSix ? 2 : CustomizationSection.CurrMinorVer, 0)
        {
        }

        /// <summary>
        /// These are the only storage; MajorVersion and its siblings below just read them back.
        /// </summary>
        public int SerializedMajorVersion { get; set; }
        public int SerializedMinorVersion { get; set; }
        public int SerializedUserVersion { get; set; }

        public int MajorVersion { get { return SerializedMajorVersion; } }
        public int MinorVersion { get { return SerializedMinorVersion; } }
        public int UserVersion { get { return SerializedUserVersion; } }

        /// <summary>
        /// Parts are compared in order, and the first that differs decides. For example, 16.2.0
        /// against 16.2.3 finds major and minor equal, then 0 &lt; 3 gives -1. A null or
        /// non-Revision argument gives 1, ranking this instance higher.
        /// </summary>
        public int CompareTo(object obj)
        {
            Revision other = obj as Revision;
            if (other == null)
                return 1;
            int c = MajorVersion.CompareTo(other.MajorVersion);
            if (c == 0)
                c = MinorVersion.CompareTo(other.MinorVersion);
            if (c == 0)
                c = UserVersion.CompareTo(other.UserVersion);
            return c;
        }

        public static bool operator <(Revision a, Revision b) { return Compare(a, b) < 0; }
        public static bool operator >(Revision a, Revision b) { return Compare(a, b) > 0; }
        public static bool operator <=(Revision a, Revision b) { return Compare(a, b) <= 0; }
        public static bool operator >=(Revision a, Revision b) { return Compare(a, b) >= 0; }

        /// <summary>
        /// With no == overload, a == null is a reference test. Two nulls compare equal, and a null
        /// left side is below any instance. A null right side reaches CompareTo and yields 1, so
        /// the operators never throw on null.
        /// </summary>
        private static int Compare(Revision a, Revision b)
        {
            if (a == null)
                return b == null ? 0 : -1;
            return a.CompareTo(b);
        }

        public override string ToString()
        {
            // For example, major 16, minor 2, user 0 prints as 16.2.0.
            return string.Format("{0}.{1}.{2}", MajorVersion, MinorVersion, UserVersion);
        }
    }

    /// <summary>
    /// The format version a customization file was written with (the FileVersion element).
    /// </summary>
    public class FileVersion : IComparable
    {
        public FileVersion() { }

        public FileVersion(int major, int minor, int incremental, int user)
        {
            SerializedMajorVersion = major;
            SerializedMinorVersion = minor;
            SerializedIncrementalVersion = incremental;
            SerializedUserVersion = user;
        }

        public int SerializedMajorVersion { get; set; }
        public int SerializedMinorVersion { get; set; }
        public int SerializedIncrementalVersion { get; set; }
        public int SerializedUserVersion { get; set; }

        public int MajorVersion { get { return SerializedMajorVersion; } }
        public int MinorVersion { get { return SerializedMinorVersion; } }
        public int IncrementalVersion { get { return SerializedIncrementalVersion; } }
        public int UserVersion { get { return SerializedUserVersion; } }

        /// <summary>Orders by major, minor, then incremental version; the user version does not count.</summary>
        public int CompareTo(object obj)
        {
            FileVersion other = obj as FileVersion;
            if (other == null)
                return 1;
            int c = MajorVersion.CompareTo(other.MajorVersion);
            if (c == 0)
                c = MinorVersion.CompareTo(other.MinorVersion);
            if (c == 0)
                c = IncrementalVersion.CompareTo(other.IncrementalVersion);
            return c;
        }

        public static bool operator <(FileVersion a, FileVersion b) { return Compare(a, b) < 0; }
        public static bool operator >(FileVersion a, FileVersion b) { return Compare(a, b) > 0; }

        /// <summary>
        /// This follows the same null rule as Revision. Only &lt; and &gt; are defined here, with
        /// no &lt;= or &gt;=.
        /// </summary>
        private static int Compare(FileVersion a, FileVersion b)
        {
            if (a == null)
                return b == null ? 0 : -1;
            return a.CompareTo(b);
        }
    }
}
