/*
 * Holds the partial menu file names of a CommonConfiguration in a PartialCuiFileCollection and
 * passes add, remove and replace requests straight to it. Both constructors create the collection
 * with this item as its owner. After an XML load, PostProcess recreates the collection if it is
 * missing and then lets it finish its own setup against this item.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml.Serialization;
using Autodesk.AutoCAD.Customization;

namespace Autodesk.AutoCAD.Customization
{
    [XmlType]
    internal class CommonItems : CustomizationElement
    {
        private PartialCuiFileCollection _partialMenuFiles;

        [XmlElement("PartialMenuFile",typeof(string))]
        public PartialCuiFileCollection PartialMenuCollection
        {
            get { return _partialMenuFiles; }
        }

        [XmlIgnore]
        public new CommonConfiguration Parent
        {
            // The cast throws InvalidCastException if the base parent is anything other than a
            // CommonConfiguration.
            get { return (CommonConfiguration)base.Parent; }
            set { base.Parent = value; }
        }

        public CommonItems() : base(null)
        {
            _partialMenuFiles = new PartialCuiFileCollection (this);
        }

        public CommonItems(CommonConfiguration par) : base(par)
        {
            _partialMenuFiles = new PartialCuiFileCollection (this);
        }

        private int CaseInsensitiveIndexOf(string str)
        {
            // Matches entries by case-insensitive comparison, so "Acad.cuix" finds "ACAD.CUIX";
            // the result is -1 when there is no match.
            return Util.CaseInsensitiveIndexOf(PartialMenuCollection, str);
        }

        public void AddPartialMenuToCollection(string fileName, object insertBefore)
        {
            PartialMenuCollection.Add(fileName, insertBefore);
        }

        public void RemovePartialMenuFromCollection(string fileName)
        {
            PartialMenuCollection.Remove(fileName);
        }

        public void ReplacePartialMenu(string newFile, string oldFile)
        {
            PartialMenuCollection.Replace(newFile, oldFile);
        }

        /// <summary>
        /// Post process on load from XML file
        /// </summary>
        internal override void PostProcess(ElementBase cc)
        {
            // The base class is processed first, then the collection.
            base.PostProcess(cc);

		    if (_partialMenuFiles == null)
                _partialMenuFiles = new PartialCuiFileCollection(this);

            _partialMenuFiles.PostProcessCollection(this);
        }
    }
}
