/*
 * Keeps one process-wide service that reads a configuration of metadata standards and profiles,
 * then loads each named standard on demand into a per-standard cache holding its handler, element
 * configuration and XML schema. The Standard property chooses which cache entry the public getters
 * read, and setting it loads that standard first and then raises MetadataStandardChanged.
 * Creating, cloning, copying, templating, serializing and validating metadata all pass through the
 * current standard's handler, so Initialize must run first to load the configuration and select a
 * standard. Loading the configuration merges the user's file with the default one, writes the
 * result back, and refreshes a backup copy of the support files.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.Schema;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Reflection;
using System.Xml.Serialization;
using Autodesk.Map.Metadata.Common.Xml;
using Autodesk.Gis.Map.Shared;


namespace Autodesk.Map.Metadata
{
    /// <summary>
    /// Delegate The help handler.
    /// </summary>
    /// <param name="contextHelpID">The help subject ID.</param>
    public delegate void HelpHandler(string contextHelpID);

    /// <summary>
    /// Class The Metadata service.
    /// </summary>
    public class MetadataService
    {
        /// <summary>
        /// Holds everything loaded for one standard. LoadStandard fills every member before adding
        /// the entry to the cache dictionary, and the outer getters only read these values.
        /// </summary>
        class MetadataServiceCache
        {
            /// <summary>
            /// Assembly loaded from the profile's AssemblyPath, and the source of the handler
            /// instance.
            /// </summary>
            Assembly _assembly;
            IMetadataSpecializationHandler _handler;
            MetadataProfile _profile;
            /// <summary>
            /// Keyed by descriptor Name; when names repeat, the first descriptor read from the
            /// element configuration is kept.
            /// </summary>
            IDictionary<string, ElementDescriptor> _elementDecsriptors;
            /// <summary>
            /// Keyed by mapping FullPath and limited to mappings whose Variable is not null or
            /// empty; when paths repeat, the first such mapping is kept.
            /// </summary>
            IDictionary<string, ElementMapping> _autoSyncElements;
            XmlService _xmlService;
            /// <summary>
            /// Built from the profile's root element name and namespace, and passed to XmlService
            /// together with the schema.
            /// </summary>
            XmlQualifiedName _rootQName;
            XmlSchema _metadataSchema;
            public MetadataServiceCache()
            {
            }
            /// <summary>
            /// Gets or sets The assembly.
            /// </summary>
            /// <value>The assembly.</value>
            public Assembly Assembly
            {
                get { return _assembly; }
                set { _assembly = value; }
            }
            /// <summary>
            /// Gets or sets The handler.
            /// </summary>
            /// <value>The handler.</value>
            public IMetadataSpecializationHandler Handler
            {
                get { return _handler; }
                set { _handler = value; }
            }
            /// <summary>
            /// Gets or sets The profile.
            /// </summary>
            /// <value>The profile.</value>
            public MetadataProfile Profile
            {
                get { return _profile; }
                set { _profile = value; }
            }
            /// <summary>
            /// Gets or sets the element decsriptors.
            /// </summary>
            /// <value>The element decsriptors.</value>
            public IDictionary<string, ElementDescriptor> ElementDecsriptors
            {
                get { return _elementDecsriptors; }
                set { _elementDecsriptors = value; }
            }
            /// <summary>
            /// Gets or sets the element auto sync.
            /// </summary>
            /// <value>The element auto sync.</value>
            public IDictionary<string, ElementMapping> AutoSyncElements
            {
                get { return _autoSyncElements; }
                set { _autoSyncElements = value; }
            }
            /// <summary>
            /// Gets or sets the XML service.
            /// </summary>
            /// <value>The XML service.</value>
            public XmlService XmlService
            {
                get { return _xmlService; }
                set { _xmlService = value; }
            }
            /// <summary>
            /// Gets or sets the name of the root Q.
            /// </summary>
            /// <value>The name of the root Q.</value>
            public XmlQualifiedName RootQName
            {
                get { return _rootQName; }
                set { _rootQName = value; }
            }
            /// <summary>
            /// Gets or sets the metadata schema.
            /// </summary>
            /// <value>The metadata schema.</value>
            public XmlSchema MetadataSchema
            {
                get { return _metadataSchema; }
                set { _metadataSchema = value; }
            }
        }
        /// <summary>
        /// Private, so the only instance is the one created by the static field initializer.
        /// Nothing is loaded here; the false flag makes the first Initialize call do the loading.
        /// </summary>
        MetadataService()
        {
            _metadataServiceCacheDictionary = new Dictionary<string, MetadataServiceCache>();
            _isInitialized = false;
        }

        /// <summary>
        /// Gets the instance.
        /// </summary>
        public static MetadataService Instance
        {
            // Created eagerly when the type is first used, but it has no configuration or standard
            // until Initialize has been called.
            get { return _instance; }
        }

        /// <summary>
        /// Before any standard is loaded the cache dictionary is empty, so every current-standard
        /// getter below returns null or an empty dictionary.
        /// </summary>
        private string _standard = string.Empty;
        /// <summary>
        /// Gets or sets the standard.
        /// </summary>
        /// <value>The standard.</value>
        public string Standard
        {
            get { return _standard; }
            set
            {
                // Assigning the current value does nothing: nothing is reloaded and no event is
                // raised.
                if (_standard != value)
                {
                    // Loading comes before the assignment, so if LoadStandard throws for an
                    // unknown profile or an unreadable file, _standard keeps its old value and no
                    // event is raised.
                    LoadStandard(value);
                    _standard = value;
                    // Raised after the new name is stored, so handlers that read the getters
                    // already see the new standard's data.
                    if (MetadataStandardChanged != null)
                    {
                        MetadataStandardChanged(this, new EventArgs());
                    }
                }
            }
        }

        /// <summary>
        /// Gets the handler.
        /// </summary>
        /// <value>The handler.</value>
        public IMetadataSpecializationHandler Handler
        {
            get
            {
                // Each current-standard getter uses the same lookup: the cached member for
                // Standard, or a fallback when that standard is not cached.
                if (_metadataServiceCacheDictionary.ContainsKey(this.Standard))
                {
                    return _metadataServiceCacheDictionary[this.Standard].Handler;
                }
                return null;
            }

        }

        /// <summary>
        /// Gets the metadata configuration.
        /// </summary>
        /// <value>The metadata configuration.</value>
        public MetadataConfiguration MetadataConfiguration
        {
            get { return _metadataConfiguration; }
        }

        /// <summary>
        /// Gets the current profile.
        /// </summary>
        /// <value>The current profile.</value>
        public MetadataProfile CurrentProfile
        {
            get
            {
                if (_metadataServiceCacheDictionary.ContainsKey(this.Standard))
                {
                    return _metadataServiceCacheDictionary[this.Standard].Profile;
                }
                return null;
            }
        }
        /// <summary>
        /// Gets the element descriptors.
        /// </summary>
        /// <value>The element descriptors.</value>
        public IDictionary<string, ElementDescriptor> ElementDescriptors
        {
            get
            {
                if (_metadataServiceCacheDictionary.ContainsKey(this.Standard))
                {
                    return _metadataServiceCacheDictionary[this.Standard].ElementDecsriptors;
                }
                // Returns a fresh empty dictionary rather than null, so callers can enumerate it;
                // anything added to that dictionary is not kept.
                return new Dictionary<string, ElementDescriptor>();
            }
        }
        /// <summary>
        /// Gets the element auto sync.
        /// </summary>
        /// <value>The element auto sync.</value>
        public IDictionary<string, ElementMapping> AutoSyncElements
        {
            get
            {
                if (_metadataServiceCacheDictionary.ContainsKey(this.Standard))
                {
                    return _metadataServiceCacheDictionary[this.Standard].AutoSyncElements;
                }
                // Same fallback as ElementDescriptors: an empty dictionary that is not stored
                // anywhere.
                return new Dictionary<string, ElementMapping>();
            }
        }
        /// <summary>
        /// Gets the XML service.
        /// </summary>
        /// <value>The XML service.</value>
        public XmlService XmlService
        {
            get
            {
                if (_metadataServiceCacheDictionary.ContainsKey(this.Standard))
                {
                    return _metadataServiceCacheDictionary[this.Standard].XmlService;
                }
                return null;
            }
        }
        /// <summary>
        /// Gets the name of the root Q.
        /// </summary>
        /// <value>The name of the root Q.</value>
        public XmlQualifiedName RootQName
        {
            get
            {
                if (_metadataServiceCacheDictionary.ContainsKey(this.Standard))
                {
                    return _metadataServiceCacheDictionary[this.Standard].RootQName;
                }
                return null;
            }
        }
        /// <summary>
        /// Gets the metadata schema.
        /// </summary>
        /// <value>The metadata schema.</value>
        public XmlSchema MetadataSchema
        {
            get
            {
                if (_metadataServiceCacheDictionary.ContainsKey(this.Standard))
                {
                    return _metadataServiceCacheDictionary[this.Standard].MetadataSchema;
                }
                return null;
            }
        }
        /// <summary>
        /// The default sends help IDs to AcMapSharedUtils.InvokeHelp. The setter lets callers
        /// replace it and performs no null check.
        /// </summary>
        private HelpHandler _helpHandler = new HelpHandler(MetadataService.InternalHelpHandler);
        /// <summary>
        /// Gets or sets the help handler.
        /// </summary>
        /// <value>The help handler.</value>
        public HelpHandler HelpHandler
        {
            get { return _helpHandler; }
            set { _helpHandler = value; }
        }

        /// <summary>
        /// Maps a standard name to its loaded data. Only LoadStandard adds entries and nothing in
        /// this class removes them, so switching back to an earlier standard reuses its first load.
        /// </summary>
        private IDictionary<string, MetadataServiceCache> _metadataServiceCacheDictionary;
        private bool _isInitialized;
        /// <summary>
        /// Occurs when the metadata standard changes.
        /// </summary>
        public event EventHandler MetadataStandardChanged;
        /// <summary>
        /// Null until LoadMetadataConfiguration runs. After that it holds either the user's
        /// configuration or the default merged with the user's, and SaveConfiguration serializes
        /// it.
        /// </summary>
        private MetadataConfiguration _metadataConfiguration;
        private static MetadataService _instance = new MetadataService();


        /// <summary>
        /// Initializes the specified force.
        /// </summary>
        /// <param name="force">if set to <c>true</c> [force].</param>
        /// <returns> True if the handler has been initialized successfully. </returns>
        public bool Initialize(bool force)
        {
            // The first call, or any call with force set, reloads the configuration and reselects
            // its current standard. A forced call does not clear the cache dictionary, so
            // standards that are already loaded keep their handler and schema. Standard's setter
            // also skips the reload when the configured name matches the current one.
            if (!_isInitialized || force)
            {
                InitializeMembers();
                _isInitialized = true;
            }
            // Returns true whenever it returns at all, because the flag is either already true or
            // has just been set; failures surface as exceptions instead.
            return _isInitialized;
        }

        /// <summary>
        /// Create Metadata with variables.
        /// </summary>
        /// <param name="variables"> The default value be matched to the metadata variables</param>
        /// <returns> Created metadata.</returns>
        public Metadata CreateMetadata(IDictionary<string, object> variables)
        {
            // Needs a loaded standard, because Handler comes from the current cache entry. The
            // handler builds the empty document that the variables are then applied to.
            Metadata metadata = this.Handler.CreateEmptyMetadata();

            // Passes true for isForced, while the template and copy paths pass false. What the
            // flag changes is decided by the handler.
            this.ApplyMetadataVariables(metadata, variables, true);

            // Runs after the variables are applied, so it sees the document with their values
            // already in place.
            XmlService.CleanEmptyXmlElement(metadata.Content);

            return metadata;
        }

        /// <summary>
        /// Create Metadata with specified metadata and variables.
        /// </summary>
        /// <param name="variables"> The default value be matched to the metadata variables</param>
        /// <param name="metadata">specified metadata.</param>
        /// <returns> Created metadata.</returns>
        public Metadata CreateMetadata(Metadata metadata, IDictionary<string, object> variables)
        {
            if (metadata != null && metadata.Content != null)
            {
                // 克隆 content 后创造 ，保护原metadata 数据。
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(metadata.Content.OuterXml);
                // The copy is tagged with the current Standard rather than with the source
                // metadata's standard.
                Metadata metadata1 = new Metadata(this.Standard, xmlDoc.DocumentElement);

                this.ApplyMetadataVariables(metadata1, variables, false);
                XmlService.CleanEmptyXmlElement(metadata1.Content);
                return metadata1;
            }
            // When metadata or its Content is null, falls back to building from the handler's
            // empty metadata, with isForced set to true.
            return CreateMetadata(variables);
        }

        /// <summary>
        /// Clone Metadata.
        /// </summary>
        /// <param name="metadata">the metadata that need to be coloned.</param>
        /// <returns> Created metadata.</returns>
        public Metadata CloneMetadata(Metadata metadata)
        {
            // Returns null when there is nothing to copy. Otherwise the copy is made by reparsing
            // OuterXml into a new XmlDocument and is tagged with the current Standard.
            // SerializerMetadata relies on this so that encoding never changes the caller's
            // object.
            if (metadata != null && metadata.Content != null)
            {
                // 克隆 content 后创造 ，保护原metadata 数据。
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(metadata.Content.OuterXml);
                return new Metadata(this.Standard, xmlDoc.DocumentElement);
            }
            return null;
        }

        /// <summary>
        /// Create Metadata from the clipboard.
        /// </summary>
        /// <param name="variables"> The default value be matched to the metadata variables.</param>
        /// <returns> Created metadata.</returns>
        public Metadata CreateMetadataFromClipboard(IDictionary<string, object> variables)
        {
            // Reads the same clipboard format name that CopyToClipboard writes. When that format
            // is absent, returns null rather than throwing.
            if (Clipboard.ContainsData("Autodesk.Map.Metadata"))
            {
                object data = Clipboard.GetData("Autodesk.Map.Metadata");
                Metadata metadata = null;
                try
                {
                    // Every failure in this block, including the cast to string, parsing, the
                    // validation failure thrown just below and errors from CreateMetadata, is
                    // wrapped in a MetadataParsingException with the clipboard message. The
                    // invalid-format exception therefore ends up as the inner exception.
                    metadata = Metadata.Parse((string)data);
                    if (!this.ValidateMetadata(metadata))
                    {
                        throw new MetadataParsingException(ResourceMgr.Instance.GetString("MetadataParsingException_InvalidMetadataFormat"));
                    }
                    return this.CreateMetadata(metadata, variables);
                }
                catch (Exception e)
                {
                    throw new MetadataParsingException(ResourceMgr.Instance.GetString("MetadataParsingException_InvalidClipboardFormat"), e);
                }
            }
            return null;
        }

        /// <summary>
        /// <para> Copy the metadata in the internal clipboard. </para>
        /// </summary>
        /// <param name="metadata"> Metadata which will be copyed to clipboard.</param>
        public void CopyToClipboard(Metadata metadata)
        {
            // Stores the text from metadata.ToString(), which CreateMetadataFromClipboard later
            // turns back into metadata with Metadata.Parse. A null metadata is not checked here.
            Clipboard.SetData("Autodesk.Map.Metadata", metadata.ToString());
        }

        /// <summary>
        /// Create Metadata from the metadata template.
        /// </summary>
        /// <param name="templatePath"> The path of the metdata template.</param>
        /// <param name="variables"> The default value be matched to the metadata variables.</param>
        /// <returns> Created metadata.</returns>
        public Metadata CreateMetadataFromTemplate(string templatePath, IDictionary<string, object> variables)
        {
            if (!File.Exists(templatePath))
            {
                // The message is formatted with the file name as its first argument and the
                // directory as its second.
                throw new FileNotFoundException(string.Format(ResourceMgr.Instance.GetString("FileNotFoundException_MetadataTemplateNotFound"), Path.GetFileName(templatePath), Path.GetDirectoryName(templatePath)));
            }

            XmlDocument templateXmlDocument = new XmlDocument();
            XmlReader reader = null;
            try
            {
                XmlReaderSettings settings = new XmlReaderSettings();
                // DTDs are allowed, but with XmlResolver set to null the reader does not resolve
                // external references.
                settings.ProhibitDtd = false;
                settings.XmlResolver = null;
                reader = XmlReader.Create(templatePath, settings);
                templateXmlDocument.Load(reader);
            }
            catch (Exception ex)
            {
                // Any read or parse error is rethrown as a MetadataParsingException whose message
                // names the current standard, with the original error kept as the inner exception.
                throw new MetadataParsingException(string.Format(ResourceMgr.Instance.GetString("MetadataParsingException_InvalidMetadataTemplate"), this.Standard), ex);
            }
            finally
            {
                if (reader != null)
                {
                    // Closing the reader in finally releases the template file whether or not Load
                    // succeeded.
                    reader.Close();
                }
            }

            Metadata templateMetadata = new Metadata(this.Standard, templateXmlDocument.DocumentElement);
            // The handler decodes the raw document before it is validated. DeserializerMetadata
            // uses the same decode-then-validate order, and SerializerMetadata reverses it by
            // encoding a copy before writing.
            this.Handler.DecodeMetadata(templateMetadata, this.Standard);

            if (!this.ValidateMetadata(templateMetadata))
            {
                throw new MetadataParsingException(string.Format(ResourceMgr.Instance.GetString("MetadataParsingException_InvalidMetadataTemplate"), this.Standard));
            }

            // Variables are applied with isForced false, and unlike CreateMetadata no
            // empty-element cleanup follows.
            this.ApplyMetadataVariables(templateMetadata, variables, false);

            return templateMetadata;
        }

        /// <summary>
        /// Validate the metadata with current standard.
        /// </summary>
        /// <param name="metadata"> The metadata be validated.</param>
        /// <returns>
        ///  True if the metadata is valid, or false if invalid.
        /// </returns>
        public bool ValidateMetadata(Metadata metadata)
        {
            // Validation is left entirely to the current standard's handler, so it fails if no
            // standard is loaded.
            return this.Handler.ValidateMetadata(metadata);
        }

        /// <summary>
        /// Applies the metadata variables.
        /// </summary>
        /// <param name="metadata">The metadata.</param>
        /// <param name="variables">The variables.</param>
        /// <param name="isForced">if set to <c>true</c> [is forced].</param>
        public void ApplyMetadataVariables(Metadata metadata, IDictionary<string, object> variables, bool isForced)
        {
            this.Handler.ApplyMetadataVariables(metadata, variables, isForced);
        }

        /// <summary>
        /// <para> Create DotNet MetadataEditor.</para>
        /// </summary>
        /// <returns> Created MetadataEditor.</returns>
        public MetadataEditor CreateMetadataEditor()
        {
            // The editor receives this service together with the XmlService and Handler of the
            // standard that is current when it is created.
            MetadataEditor editor = new MetadataEditor(this);
            editor.XmlService = this.XmlService;
            editor.Handler = this.Handler;

            return editor;
        }

        public MetadataOptionsEditor CreateMetadataOptionsEditor()
        {
            // Unlike CreateMetadataEditor, only the XmlService is passed on here; no handler is
            // set.
            MetadataOptionsEditor editor = new MetadataOptionsEditor(this);
            editor.XmlService = this.XmlService;

            return editor;
        }

        /// <summary>
        /// <para> Create metadata template.</para>
        /// </summary>
        /// <param name="templateName">Metadata template name. </param>
        /// <param name="metadata"> Metidata used to create the metadata template.</param>
        /// <returns>MetadataTemplate of the current profile.</returns>
        public MetadataTemplate CreateMetadataTemplate(string templateName, Metadata metadata)
        {
            // The template directory is created on demand so the FileStream below can create the
            // template file.
            if (!Directory.Exists(MetadataConstants.METADATA_TEMPLATE_DIRECTORY))
            {
                Directory.CreateDirectory(MetadataConstants.METADATA_TEMPLATE_DIRECTORY);
            }

            // Looks up an existing template by name in the current profile. If one is found, its
            // file is overwritten in place and it keeps its path and its configuration entry.
            MetadataTemplate existingMetadataTemplate = this.CurrentProfile.MetadataTemplateSet.GetByName(templateName);
            if (existingMetadataTemplate != null)
            {
                //overwrite existing metadata template.
                FileStream stream = new FileStream(existingMetadataTemplate.Path, FileMode.Create);
                // FileMode.Create truncates the existing file before the serialized metadata is
                // written.
                SerializerMetadata(stream, metadata);
                stream.Flush();
                stream.Close();

                // The configuration is saved even though the template entry has not changed; this
                // save is not wrapped in the rollback used by the new-template branch.
                this.SaveConfiguration();
            }
            else
            {
                //create metadata template.
                existingMetadataTemplate = new MetadataTemplate();
                existingMetadataTemplate.Name = templateName;
                // The file name is the template directory, then "Template", then the current tick
                // count, then ".xml". Templates created at different ticks therefore get different
                // files, and the file name is unrelated to the template's display name.
                existingMetadataTemplate.Path = MetadataConstants.METADATA_TEMPLATE_DIRECTORY
                                                + "Template"
                                                + System.DateTime.Now.Ticks
                                                + ".xml";
                string filePath = existingMetadataTemplate.Path;
                FileStream stream = new FileStream(filePath, FileMode.Create);
                SerializerMetadata(stream, metadata);
                stream.Flush();
                stream.Close();

                // The new template is added to every profile, under every standard, whose Name
                // equals the current Standard. The lookup above searched CurrentProfile only.
                foreach (MetadataStandard metadataStandard in _metadataConfiguration.MetadataStandard)
                {
                    foreach (MetadataProfile profile in metadataStandard.MetadataProfile)
                    {
                        if (profile.Name == this.Standard)
                        {
                            profile.MetadataTemplateSet.Add(existingMetadataTemplate, true);
                        }
                    }
                }
                try
                {
                    // Only this save has a rollback. The comment below describes what happens when
                    // it fails.
                    this.SaveConfiguration();
                }
                catch (Exception e)
                {
                    // When the configuration cannot be saved, the new template is taken out of the
                    // profiles and its file is removed before the exception is passed on.
                    foreach (MetadataStandard metadataStandard in _metadataConfiguration.MetadataStandard)
                    {
                        foreach (MetadataProfile profile in metadataStandard.MetadataProfile)
                        {
                            if (profile.Name == this.Standard && profile.MetadataTemplateSet != null && profile.MetadataTemplateSet.MetadataTemplate != null)
                            {
                                profile.MetadataTemplateSet.MetadataTemplate.Remove(existingMetadataTemplate);
                            }
                        }
                    }
                    if (File.Exists(existingMetadataTemplate.Path))
                    {
                        File.Delete(existingMetadataTemplate.Path);
                    }
                    // After the rollback, the same exception object is rethrown to the caller.
                    throw e;
                }
            }

            // Returns either the existing template whose file was rewritten or the newly
            // registered one.
            return existingMetadataTemplate;
        }

        /// <summary>
        /// Saves the configuration.
        /// </summary>
        public void SaveConfiguration()
        {
            if (File.Exists(MetadataConstants.METADATA_CONFIGURATION_FILE_NEW))
            {
                // A read-only flag is replaced by Normal, which also clears any other attributes,
                // so the FileStream below can open the file for writing.
                if ((File.GetAttributes(MetadataConstants.METADATA_CONFIGURATION_FILE_NEW) & FileAttributes.ReadOnly) == FileAttributes.ReadOnly)
                {
                    File.SetAttributes(MetadataConstants.METADATA_CONFIGURATION_FILE_NEW, FileAttributes.Normal);
                }
            }

            // FileMode.Create truncates or creates the user's new-format configuration file, and
            // the whole in-memory configuration is then written to it.
            FileStream stream = new FileStream(MetadataConstants.METADATA_CONFIGURATION_FILE_NEW, FileMode.Create, FileAccess.ReadWrite);
            XmlSerializer serializer = new XmlSerializer(typeof(MetadataConfiguration));
            serializer.Serialize(stream, _metadataConfiguration);
            stream.Flush();
            stream.Close();
        }
        /// <summary>
        /// Deserializers the metadata.
        /// </summary>
        /// <param name="stream">The stream.</param>
        /// <returns> The metadata instance.</returns>
        public Metadata DeserializerMetadata(Stream stream)
        {
            // Loads a stream the same way CreateMetadataFromTemplate loads a file: read, decode
            // through the handler, then validate.
            XmlDocument xmlDocument = new XmlDocument();
            XmlReader reader = null;
            try
            {
                XmlReaderSettings settings = new XmlReaderSettings();
                settings.ProhibitDtd = false;
                settings.XmlResolver = null;
                // With default reader settings CloseInput is false, so closing the reader in
                // finally leaves the caller's stream open.
                reader = XmlReader.Create(stream, settings);
                xmlDocument.Load(reader);
            }
            catch (Exception ex)
            {
                // Parse errors are wrapped with the generic invalid-format message and keep the
                // original error as the inner exception.
                throw new MetadataParsingException(ResourceMgr.Instance.GetString("MetadataParsingException_InvalidMetadataFormat"), ex);
            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                }
            }

            Metadata metadata = new Metadata(this.Standard, xmlDocument.DocumentElement);
            this.Handler.DecodeMetadata(metadata, this.Standard);

            if (!this.ValidateMetadata(metadata))
            {
                // A validation failure produces the same message as a parse failure, but without
                // an inner exception.
                throw new MetadataParsingException(ResourceMgr.Instance.GetString("MetadataParsingException_InvalidMetadataFormat"));
            }

            return metadata;
        }

        /// <summary>
        /// Serializers the metadata.
        /// </summary>
        /// <param name="stream">The stream.</param>
        /// <param name="metadata">The metadata.</param>
        public void SerializerMetadata(Stream stream, Metadata metadata)
        {
            // Nothing is written when metadata or its Content is null; the stream is left
            // untouched.
            if (metadata != null && metadata.Content != null)
            {
                // Encoding is applied to a clone, so the caller's metadata keeps its decoded form
                // after it is saved.
                Metadata metadataTemp = this.CloneMetadata(metadata);
                this.Handler.EncodeMetadata(metadataTemp, this.Standard);
                // With default writer settings CloseOutput is false, so closing the writer flushes
                // the XML but leaves the stream open. CreateMetadataTemplate closes the stream
                // itself.
                XmlWriter writer = XmlWriter.Create(stream);
                metadataTemp.Content.WriteTo(writer);
                writer.Flush();
                writer.Close();
            }
        }

        /// <summary>
        /// Gets the element descriptors.
        /// </summary>
        /// <param name="standardName">Name of the standard.</param>
        /// <returns>element descriptors.</returns>
        public IDictionary<string, ElementDescriptor> GetElementDescriptors(string standardName)
        {
            // Loads any named standard on demand without changing Standard or raising the event. A
            // failed load returns an empty dictionary, and because nothing is cached on failure,
            // the next call tries to load it again.
            if (!_metadataServiceCacheDictionary.ContainsKey(standardName))
            {
                try
                {
                    LoadStandard(standardName);
                }
                catch (Exception)
                {
                    return new Dictionary<string, ElementDescriptor>();
                }
            }
            return _metadataServiceCacheDictionary[standardName].ElementDecsriptors;
        }
        /// <summary>
        /// Get the special handler of the standard. 
        /// </summary>
        /// <param name="standardName">Name of the standard.</param>
        /// <returns>The handler of the standard, or null if the standard cannot be loaded.</returns>
        public IMetadataSpecializationHandler GetHandler(string standardName)
        {
            // Same on-demand load as GetElementDescriptors, but returns null when the standard
            // cannot be loaded.
            if (!_metadataServiceCacheDictionary.ContainsKey(standardName))
            {
                try
                {
                    LoadStandard(standardName);
                }
                catch (Exception)
                {
                    return null;
                }
            }
            return _metadataServiceCacheDictionary[standardName].Handler;
        }

        /// <summary>
        /// Initializes the members.
        /// </summary>
        private void InitializeMembers()
        {
            // The configuration must be read first, because LoadStandard, called from the Standard
            // setter, searches _metadataConfiguration for the profile.
            LoadMetadataConfiguration();
            // Going through the property means the named standard is loaded and
            // MetadataStandardChanged is raised whenever the name differs from the current one.
            this.Standard = this._metadataConfiguration.CurrentStandard;
        }

        /// <summary>
        /// Loads the standard.
        /// </summary>
        /// <param name="standardName">Name of the standard.</param>
        private void LoadStandard(string standardName)
        {
            // Does nothing when the standard is already cached, so repeated loads are cheap.
            if (!_metadataServiceCacheDictionary.ContainsKey(standardName))
            {
                MetadataServiceCache metadataServiceCache = new MetadataServiceCache();

                if (_metadataConfiguration.MetadataStandard != null)
                {
                    // Searches the profiles of every standard for a Name equal to standardName.
                    // The break leaves only the inner loop, so a later standard with a profile of
                    // the same name replaces Assembly and Profile, and the last match wins.
                    foreach (MetadataStandard st in _metadataConfiguration.MetadataStandard)
                    {
                        if (st.MetadataProfile != null)
                        {
                            foreach (MetadataProfile profile in st.MetadataProfile)
                            {
                                if (profile.Name.Equals(standardName))
                                {
                                    // The assembly path is the configuration path concatenated
                                    // with the profile's AssemblyPath. It is loaded as soon as a
                                    // match is found, so every matching profile's assembly is
                                    // loaded.
                                    metadataServiceCache.Assembly = Assembly.LoadFile(MetadataConstants.METADATA_CONFIGURATION_PATH + profile.AssemblyPath);
                                    metadataServiceCache.Profile = profile;
                                    break;
                                }
                            }
                        }
                    }
                }

                // No matching profile means the standard is unsupported. The exception leaves the
                // cache unchanged.
                if (metadataServiceCache.Profile == null)
                {
                    throw new Exception(ResourceMgr.Instance.GetString("MetadataServiceException_UnsupportedStandard"));
                }
                //Instantiate handler.
                metadataServiceCache.Handler = metadataServiceCache.Assembly.CreateInstance(metadataServiceCache.Profile.InitialType) as IMetadataSpecializationHandler;
                // The handler, created from the profile's InitialType, is given the profile it was
                // created for.
                metadataServiceCache.Handler.Profile = metadataServiceCache.Profile;
                // Load other configuration.
                metadataServiceCache.RootQName = new XmlQualifiedName(metadataServiceCache.Profile.RootQualifiedName.Name, metadataServiceCache.Profile.RootQualifiedName.Namespace);
                //Load the element configurations file.
                {
                    // The element configuration file is optional. When the profile's ConfigFile
                    // does not exist, the descriptor and mapping dictionaries are still created,
                    // but they stay empty.
                    FileStream fileStream = null;
                    {
                        ElementConfiguration elementConfinguration = null;
                        {
                            if (File.Exists(MetadataConstants.METADATA_CONFIGURATION_PATH + metadataServiceCache.Profile.ConfigFile))
                            {
                                try
                                {
                                    fileStream = new FileStream(MetadataConstants.METADATA_CONFIGURATION_PATH + metadataServiceCache.Profile.ConfigFile, FileMode.Open, FileAccess.Read);
                                    XmlTextReader reader = new XmlTextReader(fileStream);
                                    // No external references are resolved while the element
                                    // configuration is deserialized.
                                    reader.XmlResolver = null;
                                    XmlSerializer deserializer = new XmlSerializer(typeof(ElementConfiguration));
                                    elementConfinguration = (ElementConfiguration)deserializer.Deserialize(reader);
                                }
                                catch (Exception ex)
                                {
                                    // The error is rethrown and the stream is closed in finally.
                                    // Because the cache entry is only added at the end, a bad
                                    // element configuration leaves the standard unloaded.
                                    throw ex;
                                }
                                finally
                                {
                                    if (fileStream != null)
                                    {
                                        fileStream.Close();
                                    }
                                }
                            }
                            
                             // Both dictionaries are created on every load, so the outer getters
                             // never see null for a cached standard.
                             metadataServiceCache.ElementDecsriptors = new Dictionary<string, ElementDescriptor>();
                             metadataServiceCache.AutoSyncElements = new Dictionary<string, ElementMapping>();

                            if (elementConfinguration != null)
                            {
                                if (elementConfinguration.ElementDescriptors != null)
                                {
                                    ElementDescriptor[] descriptors = elementConfinguration.ElementDescriptors;
                                    foreach (ElementDescriptor descriptor in descriptors)
                                    {
                                        // Duplicate descriptor names are ignored after the first.
                                        // For example, two descriptors named "title" keep only the
                                        // one that appears first in the file.
                                        if (!metadataServiceCache.ElementDecsriptors.ContainsKey(descriptor.Name))
                                        {
                                            metadataServiceCache.ElementDecsriptors.Add(descriptor.Name, descriptor);
                                        }
                                    }
                                }
                                if (elementConfinguration.ElementMappings != null)
                                {
                                    foreach (ElementMapping mapping in elementConfinguration.ElementMappings)
                                    {
                                        // A mapping is stored only if it names a variable. For
                                        // example, two mappings with FullPath "a/b" and variables
                                        // "X" and "Y" keep only X, and a mapping with an empty
                                        // Variable is never stored.
                                        if (!string.IsNullOrEmpty(mapping.Variable) && !metadataServiceCache.AutoSyncElements.ContainsKey(mapping.FullPath))
                                        {
                                            metadataServiceCache.AutoSyncElements.Add(mapping.FullPath, mapping);
                                        }
                                    }
                                }
                            }
                            
                            //Load metadata schema.
                            {
                                
                                    // Unlike the element configuration, the schema file is
                                    // required. Any read error propagates, so the standard is not
                                    // cached.
                                    XmlReader reader = null;
                                    try
                                    {
                                        reader = XmlReader.Create(MetadataConstants.METADATA_CONFIGURATION_PATH + metadataServiceCache.Profile.SchemaFile);
                                        // Passing a null validation handler to XmlSchema.Read
                                        // makes schema errors throw instead of being reported
                                        // through a callback.
                                        metadataServiceCache.MetadataSchema = XmlSchema.Read(reader, null);
                                        // The XmlService is built from the schema together with
                                        // the root qualified name that was set above.
                                        metadataServiceCache.XmlService = new XmlService(metadataServiceCache.MetadataSchema, metadataServiceCache.RootQName);
                                    }
                                    catch (Exception e)
                                    {
                                        throw e;
                                    }
                                    finally
                                    {
                                        if (reader != null)
                                        {
                                            reader.Close();
                                        }
                                    }

                                    //Add the new specification to the cache.
                                    _metadataServiceCacheDictionary.Add(standardName, metadataServiceCache);
                                
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// The internal help handler that implements the AutoCAD help system.
        /// </summary>
        /// <param name="contextHelpID">The Help subject ID.</param>
        static void InternalHelpHandler(string contextHelpID)
        {
            // Static so that it can serve as the default value in the _helpHandler field
            // initializer.
            AcMapSharedUtils.InvokeHelp(contextHelpID);
        }


        /// <summary>
        /// Loads the metadata configuration.
        /// </summary>
        private void LoadMetadataConfiguration()
        {
            // Makes sure the template directory exists before any template is created or merged.
            if (!Directory.Exists(MetadataConstants.METADATA_TEMPLATE_DIRECTORY))
            {
                Directory.CreateDirectory(MetadataConstants.METADATA_TEMPLATE_DIRECTORY);
            }
            // When neither the new-format nor the old-format user file exists, the default file is
            // copied over as the user's new-format file and read as the configuration. The early
            // return skips the version merge, SaveConfiguration and the support-file backup.
            if (!File.Exists(MetadataConstants.METADATA_CONFIGURATION_FILE_NEW) && !File.Exists(MetadataConstants.METADATA_CONFIGURATION_FILE))
            {
                File.Copy(MetadataConstants.METADATA_DEFAULT_CONFIGURATION_FILE_NEW, MetadataConstants.METADATA_CONFIGURATION_FILE_NEW, true);

                XmlTextReader reader = new XmlTextReader(MetadataConstants.METADATA_CONFIGURATION_FILE_NEW);
                reader.XmlResolver = null;
                XmlSerializer deserializer = new XmlSerializer(typeof(MetadataConfiguration));
                _metadataConfiguration = (MetadataConfiguration)deserializer.Deserialize(reader);
                reader.Close();
                return;
            }
            else
            {
                // Reached when at least one user file exists. The new-format file is preferred,
                // and the old-format file is read only when the new one is missing.
                MetadataConfiguration metadataConfigurationUser = null;
                XmlTextReader readerUser = null;
                try
                {
                    if (File.Exists(MetadataConstants.METADATA_CONFIGURATION_FILE_NEW))
                    {
                        readerUser = new XmlTextReader(MetadataConstants.METADATA_CONFIGURATION_FILE_NEW);
                    }
                    else if (File.Exists(MetadataConstants.METADATA_CONFIGURATION_FILE))
                    {
                        readerUser = new XmlTextReader(MetadataConstants.METADATA_CONFIGURATION_FILE);
                    }
                    // One of the two files existed at the check above, so a reader is normally
                    // created here and the user configuration is deserialized.
                    if (readerUser != null)
                    {
                        readerUser.XmlResolver = null;
                        XmlSerializer deserializerUser = new XmlSerializer(typeof(MetadataConfiguration));
                        metadataConfigurationUser = (MetadataConfiguration)deserializerUser.Deserialize(readerUser);
                    }
                }
                catch (Exception e)
                {
                    throw e;
                }
                finally
                {
                    if (readerUser != null)
                    {
                        readerUser.Close();
                    }
                }
                XmlTextReader reader = null;
                try
                {

                    // The default configuration is also read, so that its Version can be compared
                    // with the user's.
                    reader = new XmlTextReader(MetadataConstants.METADATA_DEFAULT_CONFIGURATION_FILE_NEW);
                    reader.XmlResolver = null;
                    XmlSerializer deserializer = new XmlSerializer(typeof(MetadataConfiguration));
                    _metadataConfiguration = (MetadataConfiguration)deserializer.Deserialize(reader);
                }
                catch (Exception e)
                {
                    throw e;
                }
                finally
                {
                    if (reader != null)
                    {
                        reader.Close();
                    }
                }

                // With equal versions, the user's configuration is used as is and the default is
                // dropped. Otherwise the default becomes the base, and the user's settings and
                // standards are merged into it.
                if (metadataConfigurationUser.Version == _metadataConfiguration.Version)
                {
                    _metadataConfiguration = metadataConfigurationUser;
                }
                else
                {
                    // Only these four user settings carry over to the newer default; every other
                    // top-level value comes from the default file.
                    _metadataConfiguration.AutoUpdate = metadataConfigurationUser.AutoUpdate;
                    _metadataConfiguration.AutoGenerate = metadataConfigurationUser.AutoGenerate;
                    _metadataConfiguration.LatitudePrecision = metadataConfigurationUser.LatitudePrecision;
                    _metadataConfiguration.LongitudePrecision = metadataConfigurationUser.LongitudePrecision;
                    foreach (MetadataStandard metadataStandardUser in metadataConfigurationUser.MetadataStandard)
                    {

                        MetadataStandard metadataStandard = null;
                        // Pairs the user standard with the default standard of the same Name; when
                        // no default standard has that name, metadataStandard stays null and the
                        // else branch runs.
                        foreach (MetadataStandard ms in this._metadataConfiguration.MetadataStandard)
                        {
                            if (ms.Name == metadataStandardUser.Name)
                            {

                                metadataStandard = ms;
                                break;
                            }
                        }

                        if (metadataStandard != null)
                        {

                            // Merging only happens when the user standard has exactly one profile,
                            // and it always targets the default standard's first profile.
                            if (metadataStandardUser.MetadataProfile.Count == 1)
                            {
                                if (metadataStandardUser.MetadataProfile[0].MetadataStylesheetSet != null && metadataStandardUser.MetadataProfile[0].MetadataStylesheetSet.MetadataStylesheet != null)
                                {
                                    //Merge stylesheet to the new cofiguration.
                                    if (metadataStandard.MetadataProfile[0].MetadataStylesheetSet == null)
                                    {
                                        metadataStandard.MetadataProfile[0].MetadataStylesheetSet = new MetadataStylesheetSet();
                                    }
                                    if (metadataStandard.MetadataProfile[0].MetadataStylesheetSet.MetadataStylesheet == null)
                                    {
                                        metadataStandard.MetadataProfile[0].MetadataStylesheetSet.MetadataStylesheet = new List<MetadataStylesheet>();
                                    }

                                    foreach (MetadataStylesheet styleSheetUser in metadataStandardUser.MetadataProfile[0].MetadataStylesheetSet.MetadataStylesheet)
                                    {
                                        bool isAdd = false;
                                        // isAdd becomes true when a stylesheet with the same name
                                        // already exists, in which case the user's stylesheet is
                                        // skipped. For example, a user "Report" next to a default
                                        // "Report" keeps the default entry.
                                        foreach (MetadataStylesheet styleSheet in metadataStandard.MetadataProfile[0].MetadataStylesheetSet.MetadataStylesheet)
                                        {
                                            if (styleSheetUser.Name == styleSheet.Name)
                                            {
                                                isAdd = true;
                                                break;
                                            }
                                        }
                                        // A missing user stylesheet is added only if its file
                                        // exists in the backup directory. The parent directory is
                                        // the configuration path plus the stylesheet path, cut at
                                        // the last backslash. For example,
                                        // "Support\Metadata\Std\a.xsl" gives
                                        // "...Support\Metadata\Std". The file is then copied
                                        // there, overwriting any existing copy.
                                        if (!isAdd && File.Exists(MetadataConstants.METADATA_BACKUP_DIRECTORY + styleSheetUser.Path))
                                        {
                                            string tempPath = MetadataConstants.METADATA_CONFIGURATION_PATH + styleSheetUser.Path;
                                            string tempPath1 = tempPath.Substring(0, tempPath.LastIndexOf("\\"));
                                            Directory.CreateDirectory(tempPath1);
                                            File.Copy(MetadataConstants.METADATA_BACKUP_DIRECTORY + styleSheetUser.Path, MetadataConstants.METADATA_CONFIGURATION_PATH + styleSheetUser.Path, true);
                                            MetadataStylesheet metadataStylesheet = new MetadataStylesheet();
                                            metadataStylesheet.Name = styleSheetUser.Name;
                                            metadataStylesheet.Path = styleSheetUser.Path;
                                            metadataStandard.MetadataProfile[0].MetadataStylesheetSet.Add(metadataStylesheet, true);
                                        }
                                    }
                                }


                                if (metadataStandardUser.MetadataProfile[0].MetadataTemplateSet != null && metadataStandardUser.MetadataProfile[0].MetadataTemplateSet.MetadataTemplate != null)
                                {
                                    //Merge template to the new cofiguration.
                                    if (metadataStandard.MetadataProfile[0].MetadataTemplateSet == null)
                                    {
                                        metadataStandard.MetadataProfile[0].MetadataTemplateSet = new MetadataTemplateSet();
                                    }
                                    if (metadataStandard.MetadataProfile[0].MetadataTemplateSet.MetadataTemplate == null)
                                    {
                                        metadataStandard.MetadataProfile[0].MetadataTemplateSet.MetadataTemplate = new List<MetadataTemplate>();
                                    }

                                    // Every user template entry is added, without the name check
                                    // or file existence check applied to stylesheets.
                                    foreach (MetadataTemplate templateUser in metadataStandardUser.MetadataProfile[0].MetadataTemplateSet.MetadataTemplate)
                                    {
                                        MetadataTemplate metadataTemplate = new MetadataTemplate();
                                        metadataTemplate.Name = templateUser.Name;
                                        metadataTemplate.Path = templateUser.Path;
                                        metadataStandard.MetadataProfile[0].MetadataTemplateSet.Add(metadataTemplate, true);
                                    }
                                }
                            }
                        }
                        else
                        {
                            //Add metadataStandard.
                            try
                            {
                                // A standard that the default configuration does not have is
                                // adopted only when it has exactly one profile and both its
                                // assembly and schema file exist in the backup directory.
                                if (metadataStandardUser.MetadataProfile.Count == 1)
                                {
                                    if (File.Exists(MetadataConstants.METADATA_BACKUP_DIRECTORY + metadataStandardUser.MetadataProfile[0].AssemblyPath)
                                        && File.Exists(MetadataConstants.METADATA_BACKUP_DIRECTORY + metadataStandardUser.MetadataProfile[0].SchemaFile))
                                    {
                                        string tempUserStandardPath = MetadataConstants.METADATA_BACKUP_DIRECTORY + metadataStandardUser.MetadataProfile[0].SchemaFile;
                                        // The standard's root folder is found by cutting the
                                        // schema path at "\Configuration\Schema". For example,
                                        // backup + "Std\Configuration\Schema\s.xsd" gives backup +
                                        // "Std". Its whole tree is then mirrored into the
                                        // configuration path.
                                        string tempUserStandardPath2 = tempUserStandardPath.Substring(0, tempUserStandardPath.IndexOf("\\Configuration\\Schema"));
                                        string[] userMetadataDirectories = Directory.GetDirectories(tempUserStandardPath2, "*", SearchOption.AllDirectories);

                                        foreach (string standarddir in userMetadataDirectories)
                                        {
                                            // Swapping the backup prefix for the configuration
                                            // path maps each backed-up folder to its place under
                                            // the configuration path.
                                            string tempStandardPath = standarddir.Replace(MetadataConstants.METADATA_BACKUP_DIRECTORY, MetadataConstants.METADATA_CONFIGURATION_PATH);
                                            if (!Directory.Exists(tempStandardPath))
                                            {
                                                Directory.CreateDirectory(tempStandardPath);
                                            }
                                        }
                                        string[] userMetadataFiles = Directory.GetFiles(tempUserStandardPath2, "*.*", SearchOption.AllDirectories);
                                        foreach (string standardfile in userMetadataFiles)
                                        {
                                            string tempStandardPath = standardfile.Replace(MetadataConstants.METADATA_BACKUP_DIRECTORY, MetadataConstants.METADATA_CONFIGURATION_PATH);
                                            // Files that already exist under the configuration
                                            // path are kept and not overwritten.
                                            if (!File.Exists(tempStandardPath))
                                            {
                                                File.Copy(standardfile, tempStandardPath);
                                            }

                                        }



                                        if (File.Exists(MetadataConstants.METADATA_BACKUP_DIRECTORY + metadataStandardUser.MetadataProfile[0].AssemblyPath))
                                        {
                                            // The assembly is copied only if it is missing, and
                                            // the profile is rebuilt field by field from the
                                            // user's profile.
                                            if (!File.Exists(MetadataConstants.METADATA_CONFIGURATION_PATH + metadataStandardUser.MetadataProfile[0].AssemblyPath))
                                            {
                                                File.Copy(MetadataConstants.METADATA_BACKUP_DIRECTORY + metadataStandardUser.MetadataProfile[0].AssemblyPath, MetadataConstants.METADATA_CONFIGURATION_PATH + metadataStandardUser.MetadataProfile[0].AssemblyPath);
                                            }
                                            metadataStandard = new MetadataStandard();
                                            metadataStandard.Name = metadataStandardUser.Name;
                                            metadataStandard.MetadataProfile = new List<MetadataProfile>();
                                            MetadataProfile metadataProfile = new MetadataProfile();
                                            metadataStandard.MetadataProfile.Add(metadataProfile);
                                            metadataProfile.AssemblyPath = metadataStandardUser.MetadataProfile[0].AssemblyPath;
                                            metadataProfile.ConfigFile = metadataStandardUser.MetadataProfile[0].ConfigFile;
                                            metadataProfile.Description = metadataStandardUser.MetadataProfile[0].Description;
                                            metadataProfile.DisplayName = metadataStandardUser.MetadataProfile[0].DisplayName;
                                            metadataProfile.InitialType = metadataStandardUser.MetadataProfile[0].InitialType;
                                            metadataProfile.IsDefault = metadataStandardUser.MetadataProfile[0].IsDefault;
                                            metadataProfile.Name = metadataStandardUser.MetadataProfile[0].Name;
                                            metadataProfile.RootQualifiedName = metadataStandardUser.MetadataProfile[0].RootQualifiedName;
                                            metadataProfile.SchemaFile = metadataStandardUser.MetadataProfile[0].SchemaFile;
                                            metadataProfile.MetadataStylesheetSet = new MetadataStylesheetSet();

                                            metadataProfile.MetadataStylesheetSet.MetadataStylesheet = new List<MetadataStylesheet>();
                                            metadataProfile.MetadataTemplateSet = new MetadataTemplateSet();
                                            metadataProfile.MetadataTemplateSet.MetadataTemplate = new List<MetadataTemplate>();
                                            // The stylesheet and template lists are copied by Name
                                            // and Path only, without checking whether their files
                                            // exist.
                                            foreach (MetadataStylesheet stsheet in metadataStandardUser.MetadataProfile[0].MetadataStylesheetSet.MetadataStylesheet)
                                            {
                                                MetadataStylesheet metadataSheet = new MetadataStylesheet();
                                                metadataProfile.MetadataStylesheetSet.Add(metadataSheet, true);
                                                metadataSheet.Name = stsheet.Name;
                                                metadataSheet.Path = stsheet.Path;

                                            }
                                            foreach (MetadataTemplate temp in metadataStandardUser.MetadataProfile[0].MetadataTemplateSet.MetadataTemplate)
                                            {

                                                MetadataTemplate metadataTemp = new MetadataTemplate();
                                                metadataProfile.MetadataTemplateSet.Add(metadataTemp, true);
                                                metadataTemp.Name = temp.Name;
                                                metadataTemp.Path = temp.Path;
                                            }
                                            // The rebuilt standard is appended to the merged
                                            // configuration, so it is saved and can be loaded by
                                            // LoadStandard.
                                            _metadataConfiguration.MetadataStandard.Add(metadataStandard);

                                        }
                                    }
                                }
                            }
                            catch
                            {
                                //don't throw exception if error occur while addding metadatastandard

                            }
                        }
                    }
                }
            }
            // Writes the merged result to the new-format file. Its Version now equals the
            // default's, so the next start takes the equal-version path for as long as the default
            // file is unchanged.
            SaveConfiguration();

            //Use backup folder to save support folder files.
            try
            {
                // Runs after the merge, which reads stylesheets and standards from the backup
                // directory. The backup "Support" folder is then deleted and rebuilt from the
                // configuration path's Support\Metadata tree.
                if (Directory.Exists(MetadataConstants.METADATA_BACKUP_DIRECTORY + "Support"))
                {
                    Directory.Delete(MetadataConstants.METADATA_BACKUP_DIRECTORY + "Support", true);
                }
                // Every subfolder of Support\Metadata is recreated under the backup directory
                // before the files are copied into it.
                string[] userMetadataDirectories = Directory.GetDirectories(MetadataConstants.METADATA_CONFIGURATION_PATH + Path.Combine("Support", "Metadata"), "*", SearchOption.AllDirectories);

                foreach (string standarddir in userMetadataDirectories)
                {
                    string tempStandardPath = standarddir.Replace(MetadataConstants.METADATA_CONFIGURATION_PATH, MetadataConstants.METADATA_BACKUP_DIRECTORY);
                    if (!Directory.Exists(tempStandardPath))
                    {
                        Directory.CreateDirectory(tempStandardPath);
                    }
                }
                string[] userMetadataFiles = Directory.GetFiles(MetadataConstants.METADATA_CONFIGURATION_PATH + Path.Combine("Support", "Metadata"), "*.*", SearchOption.AllDirectories);
                foreach (string standardfile in userMetadataFiles)
                {
                    // String.Replace swaps every occurrence of the configuration path for the
                    // backup directory in the file path.
                    string tempStandardPath = standardfile.Replace(MetadataConstants.METADATA_CONFIGURATION_PATH, MetadataConstants.METADATA_BACKUP_DIRECTORY);
                    //Except Files exist in backupRoot
                    if (!File.Exists(tempStandardPath))
                    {
                        File.Copy(standardfile, tempStandardPath, true);
                    }

                }
                // Every profile's assembly is copied to the backup directory, overwriting any
                // older copy. An error in any step of this block, such as a missing assembly, ends
                // the backup quietly and skips the remaining copies.
                foreach (MetadataStandard metadataStandard in _metadataConfiguration.MetadataStandard)
                {
                    foreach (MetadataProfile metadataProfile in metadataStandard.MetadataProfile)
                    {
                        File.Copy(MetadataConstants.METADATA_CONFIGURATION_PATH + metadataProfile.AssemblyPath, MetadataConstants.METADATA_BACKUP_DIRECTORY + metadataProfile.AssemblyPath, true);
                    }
                }

            }
            catch
            {
                //don't throw exception if error occur while new profile is added but server file not coexists.

            }
        }
    }
}
