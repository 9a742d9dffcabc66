using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using Autodesk.MapGuide.Studio.Site;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.MapPublish
{
    /// <summary>What was published, and what could not be.</summary>
    public class AcMapMgpLog
    {
        private readonly List<string> m_entries = new List<string>();

        public void Add(string entry) { m_entries.Add(entry); }

        public string[] Entries { get { return m_entries.ToArray(); } }
    }

    /// <summary>A resource of the map being published: its document and data, under its id in the add-on's repository.</summary>
    public class AcMapMgpResource
    {
        public AcMapMgpResource(ResourceType type, string resourceId, string content)
        {
            Type = type;
            ResourceId = resourceId;
            Content = content;
            Data = new Dictionary<string, byte[]>();
        }

        public ResourceType Type { get; private set; }
        public string ResourceId { get; private set; }
        public string Content { get; set; }
        public Dictionary<string, byte[]> Data { get; private set; }

        public virtual void Accept(AcMapMgpVisitor visitor) { visitor.Visit(this); }
    }

    /// <summary>A layer of the map, with the feature source it draws from.</summary>
    public class AcMapMgpLayer : AcMapMgpResource
    {
        public AcMapMgpLayer(string resourceId, string content) : base(ResourceType.LayerDefinition, resourceId, content)
        {
            var source = XDocument.Parse(content).Descendants("ResourceId").FirstOrDefault();
            FeatureSourceId = source == null ? null : source.Value;
        }

        public string FeatureSourceId { get; private set; }

        public override void Accept(AcMapMgpVisitor visitor) { visitor.VisitLayer(this); }
    }

    public abstract class AcMapMgpVisitor
    {
        public abstract void Visit(AcMapMgpResource resource);
        public abstract void VisitLayer(AcMapMgpLayer layer);
    }

    /// <summary>
    /// Collects a map definition with its layers and their feature sources from the add-on's
    /// repository into a package for the site's folder: each resource gets an id in that folder, the
    /// documents' references are pointed at the new ids, and the listener sees each one first.
    /// </summary>
    public class AcMapMgpUploader : AcMapMgpVisitor
    {
        private readonly IMgpUploaderListener m_listener;
        private readonly AcMapMgpLog m_log;
        private readonly MgResourceService m_source;
        private readonly Dictionary<string, string> m_newIds = new Dictionary<string, string>();
        private readonly List<AcMapMgpResource> m_resources = new List<AcMapMgpResource>();
        private string m_folder;

        public AcMapMgpUploader(IMgpUploaderListener listener, AcMapMgpLog log, MgResourceService source)
        {
            m_listener = listener;
            m_log = log;
            m_source = source;
        }

        /// <summary>Fills the package; returns the new id of the map definition.</summary>
        public string Upload(MgResourceIdentifier mapDefinition, string folder, PackageWriter package)
        {
            m_folder = folder;
            var map = Read(mapDefinition.ToString(), ResourceType.MapDefinition);
            foreach (var layerId in XDocument.Parse(map.Content).Descendants("MapLayer").Select(l => (string)l.Element("ResourceId")))
            {
                if (m_newIds.ContainsKey(layerId))
                    continue;
                var layer = new AcMapMgpLayer(layerId, m_source.GetResourceContent(new MgResourceIdentifier(layerId)).ToString());
                NewId(layer);
                layer.Accept(this);
            }
            NewId(map);
            map.Accept(this);
            foreach (var resource in m_resources)
            {
                string content = resource.Content;
                foreach (var id in m_newIds)
                    content = content.Replace(id.Key, id.Value);
                package.AddResource(m_newIds[resource.ResourceId], content);
                foreach (var data in resource.Data)
                    package.AddResourceData(m_newIds[resource.ResourceId], data.Key, data.Value);
            }
            return m_newIds[map.ResourceId];
        }

        private AcMapMgpResource Read(string resourceId, ResourceType type)
        {
            return new AcMapMgpResource(type, resourceId, m_source.GetResourceContent(new MgResourceIdentifier(resourceId)).ToString());
        }

        private void NewId(AcMapMgpResource resource)
        {
            var id = new MgResourceIdentifier(resource.ResourceId);
            string newId = m_folder + id.GetName() + "." + id.GetResourceType();
            // A resource of the same name from another folder is numbered, as a new copy's folder is.
            for (int n = 1; m_newIds.ContainsValue(newId); n++)
                newId = m_folder + id.GetName() + " (" + n + ")." + id.GetResourceType();
            m_newIds[resource.ResourceId] = newId;
        }

        public override void Visit(AcMapMgpResource resource)
        {
            if (resource.Type == ResourceType.FeatureSource)
            {
                var id = new MgResourceIdentifier(resource.ResourceId);
                var list = XDocument.Parse(m_source.EnumerateResourceData(id).ToString());
                foreach (var name in list.Descendants("Name").Select(n => n.Value))
                {
                    MgByteReader reader = m_source.GetResourceData(id, name);
                    byte[] bytes = new byte[reader.GetLength()];
                    reader.Read(bytes, bytes.Length);
                    resource.Data[name] = bytes;
                }
                m_listener.FeatureSourceToBeAdded(m_newIds[resource.ResourceId], resource.Content);
            }
            else if (resource.Type == ResourceType.MapDefinition)
            {
                m_listener.MapToBeAdded(m_newIds[resource.ResourceId]);
            }
            m_resources.Add(resource);
            m_log.Add(resource.ResourceId + " -> " + m_newIds[resource.ResourceId]);
        }

        public override void VisitLayer(AcMapMgpLayer layer)
        {
            if (layer.FeatureSourceId != null && !m_newIds.ContainsKey(layer.FeatureSourceId))
            {
                var source = Read(layer.FeatureSourceId, ResourceType.FeatureSource);
                NewId(source);
                source.Accept(this);
            }
            layer.Content = m_listener.LayerToBeAdded(m_newIds[layer.ResourceId], layer.Content);
            Visit(layer);
        }
    }

    /// <summary>The CAD program's native status bar progress meter (not here; the publisher keeps no pointer to it).</summary>
    internal struct AcMapProgressIndicator { }

    internal partial class Module1
    {
        /// <summary>The help file, as the CAD program's native core reports it.</summary>
        [System.Runtime.InteropServices.DllImport("accore.dll", EntryPoint = "acedGetContextHelpFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        internal static extern unsafe char* GetHelpFilePath();
    }
}
