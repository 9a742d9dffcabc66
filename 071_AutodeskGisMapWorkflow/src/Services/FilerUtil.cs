/*
 * Saves and loads workflow markup and its companion rules file, always through a working copy
 * whose name ends in .bak. CreateWorkingFile refreshes that copy from the file on disk and
 * rewrites one assembly name on the way in. DeserializeFromMarkup reads the copy and attaches any
 * rules it finds to the loaded activity. SerializeToMarkup writes the copy first and copies it
 * over the real file only when asked. One overload then converts the saved file to another format
 * by swapping the assembly name back and stripping certain attributes.
 */
using System;
using System.IO;
using System.Xml;
using System.Windows.Forms;
using System.Windows.Markup;
using System.Text;
using System.CodeDom;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;

using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Serialization;

using System.Workflow.Activities.Rules;

namespace Autodesk.Gis.Map.Workflow.Services
{
    public class FilerUtil
    {
        public const string WorkingFileExt = ".bak";

        public const string RulesFileExt = ".rules";

        public const string DefaultWorkflowExt = ".xoml";

        /// <summary>
        /// Appends the working extension unless it is already there: "flow.xoml" gives
        /// "flow.xoml.bak", and "flow.xoml.bak" comes back unchanged. The comparison is
        /// case-sensitive, so "flow.BAK" becomes "flow.BAK.bak".
        /// </summary>
        public static string GetWorkingFileName(string fileName)
        {
            if (string.Compare(Path.GetExtension(fileName), WorkingFileExt) == 0)
            {
                return fileName;
            }
            return fileName + WorkingFileExt;
        }

        public static string CreateWorkingFile(string fileName)
        {
            // Returns null rather than throwing when the source does not exist.
            if (!File.Exists(fileName))
            {
                return null;
            }

            string workingFileName = GetWorkingFileName(fileName);
            if (File.Exists(workingFileName))
            {
                // Resets the attributes of an existing copy, such as read-only, so the overwrite
                // below does not fail.
                File.SetAttributes(workingFileName, FileAttributes.Normal);
            }

            // Rules files are copied byte for byte. Every other file is read as text, given the
            // assembly-name rewrite and written back as UTF-8.
            if (string.Compare(Path.GetExtension(fileName), RulesFileExt) == 0)
            {
                FileInfo fileInfo = new FileInfo(fileName);
                fileInfo.CopyTo(workingFileName, true);
            }
            else
            {
                string content = __KeepCompatibilityWith2010(File.ReadAllText(fileName));
                File.WriteAllText(workingFileName, content, Encoding.UTF8);
            }

            // Replaces whatever attributes the copy had with Archive alone.
            File.SetAttributes(workingFileName, FileAttributes.Archive);

            return workingFileName;
        }

        /// <summary>
        /// Places the rules file beside the markup with the last extension swapped: "dir/flow.xoml"
        /// gives "dir/flow.rules". A name ending in .bak keeps its inner extension, so
        /// "flow.xoml.bak" gives "flow.xoml.rules".
        /// </summary>
        public static string GetRulesFileName(string markupFileName)
        {
            return Path.Combine(Path.GetDirectoryName(markupFileName), Path.GetFileNameWithoutExtension(markupFileName) + RulesFileExt);
        }

        /// <summary>
        /// Returns fileName when the file on disk was overwritten, otherwise an empty string. The
        /// other overload uses that result to decide whether there is a saved file to convert.
        /// </summary>
        public static string SerializeToMarkup(Activity workflow, string fileName, bool toOriginalFile)
        {
            // Clears the activity's x:Class value so the written markup carries no class
            // attribute; this changes the passed workflow itself.
            if (null != workflow.GetValue(WorkflowMarkupSerializer.XClassProperty))
            {
                workflow.SetValue(WorkflowMarkupSerializer.XClassProperty, null);
            }

            // The working copy is written on every call; the file named by fileName is touched
            // only when toOriginalFile is true.
            using (System.Xml.XmlWriter xmlWriter = System.Xml.XmlWriter.Create(GetWorkingFileName(fileName)))
            {
                WorkflowMarkupSerializer xomlSerializer = new WorkflowMarkupSerializer();
                xomlSerializer.Serialize(xmlWriter, workflow);
            }

            string workflowFileName = string.Empty;
            if (toOriginalFile)
            {
                FileInfo fileInfo = new FileInfo(GetWorkingFileName(fileName));
                fileInfo.CopyTo(fileName, true);
                workflowFileName = fileName;
            }
            
            RuleDefinitions ruleDefinitions = workflow.GetValue(RuleDefinitions.RuleDefinitionsProperty) as RuleDefinitions;
            if (null != ruleDefinitions)
            {
                // Rules are written only when there is at least one condition or rule set.
                // Otherwise an existing .rules file beside the markup is left as it was.
                if (ruleDefinitions.Conditions.Count > 0 || ruleDefinitions.RuleSets.Count > 0)
                {
                    string rulesFileName = FilerUtil.GetRulesFileName(fileName);
                    // The rules go through their own working copy, such as "flow.rules.bak", and
                    // reach "flow.rules" only under the same toOriginalFile flag.
                    using (System.Xml.XmlWriter rulesWriter = System.Xml.XmlWriter.Create(GetWorkingFileName(rulesFileName)))
                    {
                        WorkflowMarkupSerializer rulesSerializer = new WorkflowMarkupSerializer();
                        rulesSerializer.Serialize(rulesWriter, ruleDefinitions);
                    }

                    if (toOriginalFile)
                    {
                        FileInfo fileInfo = new FileInfo(GetWorkingFileName(rulesFileName));
                        fileInfo.CopyTo(rulesFileName, true);
                    }
                }
            }
            
            return workflowFileName;
        }

        /// <summary>
        /// Runs the plain save first. If saveAsMavericksVersion is set and the file on disk was
        /// overwritten, it then rewrites that file in place with __SaveAsMavericksFileFormat. The
        /// working copy and any rules file keep the unconverted content.
        /// </summary>
        public static void SerializeToMarkup(Activity workflow, string fileName, bool toOriginalFile, bool saveAsMavericksVersion)
        {
            string xomlFile = SerializeToMarkup(workflow, fileName, toOriginalFile);

            if (!saveAsMavericksVersion)
            {
                return;
            }

            if (string.IsNullOrEmpty(xomlFile))
            {
                return;
            }
            string content = __SaveAsMavericksFileFormat(File.ReadAllText(xomlFile));

            File.WriteAllText(xomlFile, content, Encoding.UTF8);
        }

        /// <summary>
        /// Reads an activity tree from markup and attaches its rules. With fromOriginalFile set,
        /// the working copies are first rebuilt from the files on disk; otherwise the existing
        /// working copies are read as they are, so they must already exist.
        /// </summary>
        public static Activity DeserializeFromMarkup(string fileName, bool fromOriginalFile)
        {
            Activity ret = null;

            string filePath = null;
            // CreateWorkingFile gives null when fileName does not exist, so the file must be
            // present in this mode.
            if (fromOriginalFile)
            {
                filePath = FilerUtil.CreateWorkingFile(fileName);
            }
            else
            {
                filePath = FilerUtil.GetWorkingFileName(fileName);
            }

            // One serialization session covers both the markup read and the rules read.
            DesignerSerializationManager serializationManager = new DesignerSerializationManager();
            using (IDisposable serializationSession = serializationManager.CreateSession())
            {
                using (System.Xml.XmlReader xmlReader = System.Xml.XmlReader.Create(filePath))
                {
                    WorkflowMarkupSerializer xomlSerializer = new WorkflowMarkupSerializer();
                    ret = xomlSerializer.Deserialize(serializationManager as IDesignerSerializationManager, xmlReader) as Activity;
                    // Only the first collected error is shown, in a message box, and loading
                    // continues with whatever Deserialize returned.
                    if (serializationManager.Errors.Count > 0)
                    {
                        WorkflowMarkupSerializationException serError = serializationManager.Errors[0] as WorkflowMarkupSerializationException;
                        MessageBox.Show(serError.Message);
                    }
                }

                // Whether rules exist is decided by the rules file name next to fileName, even
                // when the working copy is what gets read.
                string rulesFile = FilerUtil.GetRulesFileName(fileName);
                if (File.Exists(rulesFile))
                {
                    string rulesFilePath = null;
                    if (fromOriginalFile)
                    {
                        rulesFilePath = FilerUtil.CreateWorkingFile(rulesFile);
                    }
                    else
                    {
                        rulesFilePath = FilerUtil.GetWorkingFileName(rulesFile);
                    }
                    
                    using (System.Xml.XmlReader xmlReader = System.Xml.XmlReader.Create(rulesFilePath))
                    {
                        WorkflowMarkupSerializer xomlSerializer = new WorkflowMarkupSerializer();
                        RuleDefinitions ruleDefinitions = xomlSerializer.Deserialize(serializationManager as IDesignerSerializationManager, xmlReader) as RuleDefinitions;
                        // Rules are attached only when both the activity and the rule definitions
                        // were read.
                        if (null != ruleDefinitions && null != ret)
                        {
                            ret.SetValue(RuleDefinitions.RuleDefinitionsProperty, ruleDefinitions);
                        }
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Rewrites the assembly name in the ComponentModel clr-namespace mapping from the Services
        /// assembly to the PlatformDependentServices assembly. Every occurrence is replaced, and
        /// content without the string passes through unchanged.
        /// </summary>
        private static string __KeepCompatibilityWith2010(string content)
        {
            StringBuilder sb = new StringBuilder(content);
            sb.Replace("clr-namespace:Autodesk.Gis.Map.Workflow.ComponentModel;Assembly=Autodesk.Map.Workflow.Services", "clr-namespace:Autodesk.Gis.Map.Workflow.ComponentModel;Assembly=Autodesk.Map.Workflow.PlatformDependentServices");
            return sb.ToString();
        }

        /// <summary>
        /// Reverses that mapping, then parses the text and strips attributes node by node before
        /// writing it back indented.
        /// </summary>
        private static string __SaveAsMavericksFileFormat(string content)
        {
            StringBuilder sb = new StringBuilder(content);
            sb.Replace("clr-namespace:Autodesk.Gis.Map.Workflow.ComponentModel;Assembly=Autodesk.Map.Workflow.PlatformDependentServices", "clr-namespace:Autodesk.Gis.Map.Workflow.ComponentModel;Assembly=Autodesk.Map.Workflow.Services");

            XmlDocument xmlDoc = new XmlDocument();
            // A null resolver keeps LoadXml from fetching any external DTD or entity.
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(sb.ToString());
            // Takes the second top-level node as the root. This expects the first node to be the
            // XML declaration that XmlWriter.Create with default settings writes ahead of the root
            // element.
            XmlNode rootNode = xmlDoc.ChildNodes[1];

            // Remove unrecognized properties.
            removeUnrecognizedProperties(rootNode);

            // Empties the builder so it can receive the re-serialized document.
            sb.Remove(0, sb.Length);

            XmlWriterSettings writterSettings = new XmlWriterSettings();
            writterSettings.Indent = true;
            using (XmlWriter xmlWriter = XmlWriter.Create(sb, writterSettings))
            {
                xmlDoc.WriteContentTo(xmlWriter);
            }

            return sb.ToString();
        }

        /// <summary>
        /// Walks the tree depth first and matches on LocalName alone, so prefixed and unprefixed
        /// elements are treated alike. Text and other nodes fall to the default case and are only
        /// descended into.
        /// </summary>
        private static void removeUnrecognizedProperties(XmlNode xmlNode)
        {
            switch (xmlNode.LocalName)
            {
                case "ConnectToFdoDataStore":
                    // Drops three attributes when they are present; missing ones are skipped.
                    XmlAttribute attr = xmlNode.Attributes["DynamicConnectionParameters"];
                    if (attr != null)
                    {
                        xmlNode.Attributes.Remove(attr);
                    }

                    attr = xmlNode.Attributes["NeedLoginInfo"];
                    if (attr != null)
                    {
                        xmlNode.Attributes.Remove(attr);
                    }

                    attr = xmlNode.Attributes["Description"];
                    if (attr != null)
                    {
                        xmlNode.Attributes.Remove(attr);
                    }

                    // ProviderName must be present here. The match is case-insensitive and SHP is
                    // tested first: a name such as "osgeo.shp" becomes "OSGeo.SHP.3.4", a name
                    // containing SDF but not SHP becomes "OSGeo.SDF.3.4", and any other provider
                    // is kept.
                    string providerName = xmlNode.Attributes["ProviderName"].Value;
                    if (providerName.ToUpper().Contains("SHP"))
                    {
                        xmlNode.Attributes["ProviderName"].Value = "OSGeo.SHP.3.4";
                    }
                    else if(providerName.ToUpper().Contains("SDF"))
                    {
                        xmlNode.Attributes["ProviderName"].Value = "OSGeo.SDF.3.4";
                    }

                    break;

                case "AddGisLayer":
                    XmlAttribute attr0 = xmlNode.Attributes["IsZoomToExtent"];
                    if (attr0 != null)
                    {
                        xmlNode.Attributes.Remove(attr0);
                    }

                    break;

                default:
                    break;
            }

            if (xmlNode.ChildNodes.Count == 0)
            {
                return;
            }

            foreach (XmlNode node in xmlNode.ChildNodes)
            {
                removeUnrecognizedProperties(node);
            }
        }

    }
}
