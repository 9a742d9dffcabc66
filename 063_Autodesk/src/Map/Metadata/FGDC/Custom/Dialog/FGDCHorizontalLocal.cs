/*
 * Edits the two children of an FGDC "local" XML element, localdes and localgeo, in two text boxes.
 * LoadData copies existing element text into the boxes, and GetValue writes the box text back as a
 * new local element under a given root. Focusing either box raises DescriptorEvent with the
 * matching tag name. The text boxes hold the only state between LoadData and GetValue.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Xml;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    public partial class FGDCHorizontalLocal : UserControl
    {
        /// <summary>
        /// This is a public delegate field rather than an event, so any holder can also invoke or
        /// replace it; each box's Enter handler raises it with its own tag name.
        /// </summary>
        public EventHandler<DescriptorEventArgs> DescriptorEvent;

        public FGDCHorizontalLocal()
        {
            InitializeComponent();
        }

        private void textBoxLocalDescription_Enter(object sender, EventArgs e)
        {
            DescriptorEventArgs eaDes = new DescriptorEventArgs("localdes");
            if (DescriptorEvent != null)
                DescriptorEvent(sender, eaDes);
        }

        private void textBoxLocalGeographicInformation_Enter(object sender, EventArgs e)
        {
            DescriptorEventArgs eaDes = new DescriptorEventArgs("localgeo");
            if (DescriptorEvent != null)
                DescriptorEvent(sender, eaDes);
        }

        /// <summary>
        /// Load the horizontal localist information.
        /// </summary>
        /// <param name="localElement"></param>
        public void LoadData(XmlElement localElement)
        {
            XmlNodeList localDesNode = localElement.GetElementsByTagName("localdes");
            // Only an exact single match is loaded. With zero or several elements of that tag
            // anywhere in the subtree, the box keeps whatever text it had.
            if (localDesNode != null && localDesNode.Count == 1)
            {
                this.textBoxLocalDescription.Text = localDesNode[0].InnerText;
            }

            XmlNodeList localGeoNode = localElement.GetElementsByTagName("localgeo");
            if (localGeoNode != null && localGeoNode.Count == 1)
            {
                this.textBoxLocalGeographicInformation.Text = localGeoNode[0].InnerText;
            }
        }

        /// <summary>
        /// Get the display name.
        /// </summary>
        /// <returns></returns>
        public string GetDisplayName()
        {
            return ResourceMgr.Instance.GetString("Local1");
        }

        /// <summary>
        /// Get the value of user input.
        /// </summary>
        /// <returns></returns>
        public XmlElement GetValue(XmlElement rootElement)
        {
            // New elements come from the root's own document because AppendChild rejects nodes
            // created by a different XmlDocument.
            XmlDocument doc = rootElement.OwnerDocument;

            XmlElement localElement = doc.CreateElement("local");
            XmlElement localDesElement = doc.CreateElement("localdes");
            localDesElement.InnerText = this.textBoxLocalDescription.Text;
            localElement.AppendChild(localDesElement);

            XmlElement localGeoElement = doc.CreateElement("localgeo");
            localGeoElement.InnerText = this.textBoxLocalGeographicInformation.Text;
            localElement.AppendChild(localGeoElement);

            // Both children are always written, even when empty. Each call appends another local
            // element, so calling twice leaves two under the root.
            rootElement.AppendChild(localElement);

            return rootElement;
        }
    }
}
