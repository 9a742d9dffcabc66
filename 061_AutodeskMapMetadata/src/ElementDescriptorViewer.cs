/*
 * Shows an element descriptor's display name in a caption label and builds a read-only text body
 * from its description, example and question-and-answer entries. SetDescriptor rebuilds the text
 * from scratch on each call. A null descriptor falls back to ClearDescriptor, which empties both
 * controls.
 */
using System;
using System.Text;
using System.Windows.Forms;

namespace Autodesk.Map.Metadata
{
    public partial class ElementDescriptorViewer : UserControl
    {
        public ElementDescriptorViewer()
        {
            InitializeComponent();
        }

        public void SetDescriptor(ElementDescriptor descriptor)
        {
            if (descriptor != null)
            {
                _labCaption.Text = descriptor.DisplayName;

                _tbContent.Text = "";
                // Whitespace-only text is skipped, so a blank description adds no empty paragraph.
                if (!string.IsNullOrEmpty(descriptor.Description) && !string.IsNullOrEmpty(descriptor.Description.Trim()))
                {
                    _tbContent.Text += descriptor.Description + "\r\n\r\n";
                }

                if (!string.IsNullOrEmpty(descriptor.Example) && !string.IsNullOrEmpty(descriptor.Example.Trim()))
                {
                    _tbContent.Text += ResourceMgr.Instance.GetString("Example") + ":\r\n" + descriptor.Example;
                }

                // The FAQ heading appears whenever the array is non-null, even if it is empty.
                // Each entry adds a question line, an answer line and a blank line.
                if (descriptor.FAQ != null)
                {
                    _tbContent.Text += "\r\n" + ResourceMgr.Instance.GetString("FAQ") + ":\r\n";
                    for (int i = 0; i < descriptor.FAQ.Length; i++)
                    {
                        _tbContent.Text += descriptor.FAQ[i].Question + "\r\n";
                        _tbContent.Text += descriptor.FAQ[i].Answer + "\r\n\r\n";
                    }
                }
            }
            else
            {
                ClearDescriptor();
            }
        }
        public void ClearDescriptor()
        {
            _labCaption.Text = string.Empty;
            _tbContent.Text = string.Empty;
        }
    }
}
