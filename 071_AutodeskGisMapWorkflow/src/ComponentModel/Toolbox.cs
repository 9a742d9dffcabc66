using System;
using System.Collections.Generic;
using System.Collections;
using System.Xml;
using System.Workflow.ComponentModel.Design;
using System.Reflection;
using System.IO;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    #region Toolbox class

    /// <summary>
    /// Base class that represents a toolbox
    /// </summary>
    internal class Toolbox : SortedList<string, ActivityInfo>
    {
        /// <summary>
        /// Constructor
        /// Takes a path to the XML file that provides
        /// the information about the toolbox items
        /// </summary>
        /// <param name="toolboxFilePath">Path to the XML toolbox definition</param>
        public Toolbox(string toolboxFilePath)
        {
            // This constructor opens the file for read only and closes the stream itself once
            // addToolboxItems returns or throws.
            Stream s = new FileStream(toolboxFilePath, FileMode.Open, FileAccess.Read);
            try
            {
                addToolboxItems(s);
            }
            finally
            {
                s.Close();
            }

        }
        /// <summary>
        /// The stream is read from its current position and left open, so the caller keeps
        /// ownership and must close it.
        /// </summary>
        public Toolbox(Stream toolboxStream)
        {
            addToolboxItems(toolboxStream);

        }

        /// <summary>
        /// Reads the toolbox items from the XML toolbox definition.
        /// </summary>
        /// <param name="toolboxStream"></param>
        private void addToolboxItems(Stream toolboxStream)
        {
            // Load the xml doc
            XmlDocument doc = new XmlDocument();
            doc.Load(toolboxStream);
            // Parse the xml into a list of toolbox items
            XmlNodeList itemList = doc.GetElementsByTagName("Activity");
            foreach (XmlNode activityInfo in itemList)
            {
                // Load each node... then the data in the node
                XmlNodeList childNodes = activityInfo.ChildNodes;
                ActivityInfo tbi = new ActivityInfo();
                foreach (XmlNode child in childNodes)
                {
                    // Upper-casing the element name makes the tag match case-insensitive, so
                    // "name" and "Name" both work. Unknown child elements are ignored, and missing
                    // ones leave that property unset.
                    if (child.Name.ToUpper() == "NAME")
                    {
                        tbi.Name = child.InnerText;
                    }

                    if (child.Name.ToUpper() == "QUALIFIEDNAME")
                    {
                        tbi.QualifiedName = child.InnerText;
                    }

                    if (child.Name.ToUpper() == "GROUP")
                    {
                        tbi.Group = child.InnerText;
                    }

                    if (child.Name.ToUpper() == "PROVIDER")
                    {
                        tbi.Provider = child.InnerText;
                    }
                    if (child.Name.ToUpper() == "ASSEMBLY")
                    {
                        tbi.Assembly = child.InnerText;
                    }

                }
                // The list is keyed by Name, so a second Activity with the same Name makes
                // SortedList.Add throw. Items stay ordered by name.
                this.Add(tbi.Name, tbi);
            }


        }
    }
    #endregion
}
