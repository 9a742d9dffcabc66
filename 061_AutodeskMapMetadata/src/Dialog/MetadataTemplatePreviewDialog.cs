/*
 * Shows a metadata template file in an embedded web browser, styled with the current stylesheet of
 * the selected profile when one is found. The caller creates the dialog with a template and should
 * set SelectedProfileName before the form loads, because OnLoad reads it once. With a stylesheet,
 * OnLoad writes a copy of the template to a temporary file with an xml-stylesheet instruction and
 * points the browser at it; otherwise it shows the raw XML as text. Dispose later deletes that
 * temporary file.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Xml;
using System.IO;
using Autodesk.Gis.Map.ToolUtils;

namespace Autodesk.Map.Metadata.Dialog
{
    public class MetadataTemplatePreviewDialog : System.Windows.Forms.Form
    {
        MetadataTemplate _template;
        /// <summary>
        /// Starts empty, so OnLoad matches only a profile with an empty name unless a name is
        /// assigned first.
        /// </summary>
        private string _selectedProfile = string.Empty;
        /// <summary>
        /// Path of the styled copy written by OnLoad; stays null when no copy was made, so Dispose
        /// has nothing to delete.
        /// </summary>
        private string _tempFileName = null;

        public MetadataTemplatePreviewDialog(MetadataTemplate template)
	    {
		    _template = template;
            InitializeComponent();
            this.Icon = Icons.MapIcon;
	    }

        public string SelectedProfileName
        {
            get
            {
                return _selectedProfile;
            }
            set
            {
                _selectedProfile = value;
            }
        }

        protected override void OnLoad(EventArgs e)
        {
            // Without a template the browser is left blank.
            if (null == _template)
            {
                return;
            }

            MetadataStylesheet stylesheet = null;
            // Finds the first profile with the selected name, across all standards, whose Current
            // stylesheet name matches an entry in its set; if a matching profile has no such
            // entry, the search goes on to later profiles.
            foreach (MetadataStandard standard in MetadataService.Instance.MetadataConfiguration.MetadataStandard)
            {
                foreach (MetadataProfile profile in standard.MetadataProfile)
                {
                    if (profile.Name == _selectedProfile)
                    {
                        string currentItem = profile.MetadataStylesheetSet.Current;

                        foreach (MetadataStylesheet item in profile.MetadataStylesheetSet.MetadataStylesheet)
                        {
                            if (item.Name == currentItem)
                            {
                                stylesheet = item;
                                break;
                            }
                        }
                    }

                    // Once found, these two breaks leave the profile and standard loops as well.
                    if (stylesheet != null)
                    {
                        break;
                    }
                }

                if (stylesheet != null)
                {
                    break;
                }
            }            

            // Falls back to the raw view when no stylesheet was found or its file is not on disk
            // under the configuration path.
            if (stylesheet != null && File.Exists(MetadataConstants.METADATA_CONFIGURATION_PATH + stylesheet.Path))
            {
                try
                {
                    XmlDocument doc = new XmlDocument();
                    // With no resolver, loading does not fetch external entities or DTDs.
                    doc.XmlResolver = null;
                    // The href holds the full stylesheet path, so the browser can find the XSL
                    // wherever the temporary copy is written.
                    string piStyleSheet = "type='text/xsl' href='" + MetadataConstants.METADATA_CONFIGURATION_PATH + stylesheet.Path + "'";
                    XmlProcessingInstruction PI = doc.CreateProcessingInstruction("xml-stylesheet", piStyleSheet);

                    doc.Load(_template.Path);
                    // The instruction must come before the root element for the browser to apply
                    // the XSL transform.
                    doc.InsertBefore(PI, doc.DocumentElement);

                    // GetTempFileName creates an empty file; the copy is saved under that name
                    // plus ".xml" so the browser treats it as XML, and the empty base file is then
                    // deleted.
                    string tempBaseName = Path.GetTempFileName();
                    string tempFileName = tempBaseName + ".xml";

                    doc.Save(tempFileName);
                    File.Delete(tempBaseName);
                    _tempFileName = tempFileName;

                    _wbMetadataPreview.Url = new Uri(tempFileName);
                }
                catch (Exception ex)
                {
                    // Any failure while loading, saving or navigating is shown as the exception
                    // message in the browser.
                    this._wbMetadataPreview.DocumentText = ex.Message;
                }

            }
            else
            {
                try
                {
                    XmlTextReader reader = new XmlTextReader(_template.Path);
                    reader.XmlResolver = null;
                    reader.MoveToContent();
                    // Shows the root element's markup as plain document text, with no transform.
                    this._wbMetadataPreview.DocumentText = reader.ReadOuterXml();
                    reader.Close();
                }
                catch (Exception ex)
                {
                    this._wbMetadataPreview.DocumentText = ex.Message;
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
            // The temporary file is deleted after the base dispose has released the browser;
            // delete failures are ignored so closing the dialog never throws.
            if (disposing && _tempFileName != null)
            {
                try
                {
                    File.Delete(_tempFileName);
                }
                catch (IOException)
                {
                }
                catch (UnauthorizedAccessException)
                {
                }
                _tempFileName = null;
            }
        }

        #region Windows Form Designer generated code

        private System.ComponentModel.IContainer components = null;

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MetadataTemplatePreviewDialog));
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this._wbMetadataPreview = new System.Windows.Forms.WebBrowser();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this._wbMetadataPreview, 0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // _wbMetadataPreview
            // 
            resources.ApplyResources(this._wbMetadataPreview, "_wbMetadataPreview");
            this._wbMetadataPreview.MinimumSize = new System.Drawing.Size(20, 20);
            this._wbMetadataPreview.Name = "_wbMetadataPreview";
            // 
            // MetadataTemplatePreviewDialog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "MetadataTemplatePreviewDialog";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.WebBrowser _wbMetadataPreview;
        #endregion
    }
}
