using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// Represents a Dump Civil 3D Assembly.
    /// </summary>
    public class DumpCivil3DAssembly
    {
        #region Attributes

        readonly List<string> _subAssemblies = new List<string>();

        /// <summary>
        /// Each group is an ordered list of sub-assembly names; Read skips groups with a zero
        /// count, so empty groups are not preserved across a save and reload.
        /// </summary>
        readonly List<IList<string>> _subAssemblyGroups = new List<IList<string>>();

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the name.
        /// </summary>
        /// <value>The name.</value>
        public string Name { get; set; }

        /// <summary>
        /// Gets or sets the display name.
        /// </summary>
        /// <value>The display name.</value>
        public string DisplayName { get; set; }

        /// <summary>
        /// Gets or sets the description.
        /// </summary>
        /// <value>The description.</value>
        public string Description { get; set; }

        /// <summary>
        /// Gets or sets the unique handle.
        /// </summary>
        /// <value>The unique handle.</value>
        public string UniqueHandle { get; set; }

        /// <summary>
        /// Gets the sub assemblies.
        /// </summary>
        /// <value>The sub assemblies.</value>
        public IList<string> SubAssemblies
        {
            get { return _subAssemblies; }
        }

        /// <summary>
        /// Gets the sub assembly groups.
        /// </summary>
        /// <value>The sub assembly groups.</value>
        public IList<IList<string>> SubAssemblyGroups
        {
            get { return _subAssemblyGroups; }
        }

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="DumpCivil3DAssembly"/> class.
        /// </summary>
        public DumpCivil3DAssembly()
        {
            Initialize();
        }

        #endregion

        private void Initialize()
        {
        }

        /// <summary>
        /// Clears the specified initialize.
        /// </summary>
        /// <param name="initialize">if set to <c>true</c> [initialize].</param>
        public void Clear(bool initialize)
        {
            // Each group is emptied in place, which also affects any caller holding a reference to
            // it.
            foreach (var sg in _subAssemblyGroups)
            {
                sg.Clear();
            }
            _subAssemblyGroups.Clear();

            _subAssemblies.Clear();

            if (initialize)
            {
                Initialize();
            }
        }

        #region File IO

        /// <summary>
        /// Reads the specified BinaryReader.
        /// </summary>
        /// <param name="br">The BinaryReader.</param>
        public void Read(BinaryReader br)
        {
            Read(br, true);
        }

        /// <summary>
        /// Reads the specified br.
        /// </summary>
        /// <param name="br">The br.</param>
        /// <param name="doublePrecision">The double precision.</param>
        public void Read(BinaryReader br, bool doublePrecision)
        {
            try
            {
                // The four strings are read in a fixed order that must match Write;
                // doublePrecision is not used because this record holds no floating-point fields.
                Name = VesperFormat.ReadBinString(br);
                DisplayName = VesperFormat.ReadBinString(br);
                Description = VesperFormat.ReadBinString(br);
                UniqueHandle = VesperFormat.ReadBinString(br);

                // Read does not clear first, so reading twice appends the sub-assemblies again.
                var count = br.ReadInt32();
                for (var i = 0; i < count; i++)
                {
                    _subAssemblies.Add(VesperFormat.ReadBinString(br));
                }

                count = br.ReadInt32();
                for (var i = 0; i < count; i++)
                {
                    var c = br.ReadInt32();
                    // With a negative count the List capacity constructor throws, and the error is
                    // rethrown as a VesperException.
                    if (c != 0)
                    {
                        var list = new List<string>(c);
                        for (var j = 0; j < c; j++)
                        {
                            list.Add(VesperFormat.ReadBinString(br));
                        }
                        _subAssemblyGroups.Add(list);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"),
                                  VesperElementType.DumpCivil3DContainer), ex,
                    VesperExceptionReason.FileIO);
            }
        }

        /// <summary>
        /// Writes the specified BinaryWriter.
        /// </summary>
        /// <param name="bw">The BinaryWriter.</param>
        public void Write(BinaryWriter bw)
        {
            Write(bw, true);
        }

        /// <summary>
        /// Writes the specified bw.
        /// </summary>
        /// <param name="bw">The bw.</param>
        /// <param name="doublePrecision">The double precision.</param>
        public void Write(BinaryWriter bw, bool doublePrecision)
        {
            try
            {
                VesperFormat.WriteBinString(bw, Name);
                VesperFormat.WriteBinString(bw, DisplayName);
                VesperFormat.WriteBinString(bw, Description);
                VesperFormat.WriteBinString(bw, UniqueHandle);

                bw.Write(_subAssemblies.Count);
                foreach (var item in _subAssemblies)
                {
                    VesperFormat.WriteBinString(bw, item);
                }

                // The group count and every group are written even when empty, while Read drops
                // empty groups.
                bw.Write(_subAssemblyGroups.Count);
                foreach (var item in _subAssemblyGroups)
                {
                    bw.Write(item.Count);
                    foreach (var subItem in item)
                    {
                        VesperFormat.WriteBinString(bw, subItem);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"),
                                  VesperElementType.DumpCivil3DContainer), ex,
                    VesperExceptionReason.FileIO);
            }
        }

        #endregion
    }
}
