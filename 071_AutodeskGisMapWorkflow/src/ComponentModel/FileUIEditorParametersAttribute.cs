using System;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// The file dialog of a file-name property: its filter and title (keys of the workflow string
    /// table), whether it saves, and whether the typed name is checked against the file system.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class FileUIEditorParametersAttribute : Attribute
    {
        private string filterKey;
        private string titleKey;

        public FileUIEditorParametersAttribute(string filterKey, string titleKey, bool isSave)
            : this(filterKey, titleKey, isSave, false)
        {
        }

        public FileUIEditorParametersAttribute(string filterKey, string titleKey, bool isSave, bool checkFileExists)
        {
            this.filterKey = filterKey;
            this.titleKey = titleKey;
            this.IsSave = isSave;
            this.CheckFileExists = checkFileExists;
        }

        public bool IsSave { get; private set; }

        public bool CheckFileExists { get; private set; }

        public string Filter
        {
            get { return LocalizedStrings.GetString(filterKey); }
        }

        public string Title
        {
            get { return LocalizedStrings.GetString(titleKey); }
        }
    }

    /// <summary>
    /// Hides a property from the input editor when false.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class BrowsableInInputEditorAttribute : Attribute
    {
        public BrowsableInInputEditorAttribute(bool browsable)
        {
            this.Browsable = browsable;
        }

        public bool Browsable { get; private set; }
    }
}
