/*
 * Keeps a registry of ExtraInfoNode objects keyed by a backslash-separated path string, shared
 * through the static Manager instance. Add stores a node and writes its key back into the node's
 * Path. The two search methods use that Path to restrict a name match to keys at or below a parent
 * node. Nodes must be added before they can be found or used as a search parent.
 */
using System;
using System.Collections.Generic;
using OSGeo.FDO.Schema;

namespace OSGeo.Map.BulkCopyManager
{
    class ExtraInfoManager
    {
        /// <summary>
        /// Created on the first read of Manager and reused after that, so every caller using
        /// Manager sees the same map.
        /// </summary>
        static ExtraInfoManager manager;

        private Dictionary<string, ExtraInfoNode> nodeMap = null;

        public static ExtraInfoManager Manager
        {
            get
            {
                if (manager == null)
                {
                    manager = new ExtraInfoManager();
                }

                return manager;
            }
        }

        public ExtraInfoManager()
        {
            nodeMap = new Dictionary<string, ExtraInfoNode>();
        }

        public void Add(string key, ExtraInfoNode value)
        {
            // Dictionary.Add throws on a duplicate key, and it does so before the node's Path is
            // written.
            nodeMap.Add(key, value);
            value.Path = key;
        }

        public void Remove(string key)
        {
            nodeMap.Remove(key);
        }

        public ExtraInfoNode Find(string key)
        {
            ExtraInfoNode node = null;

            try
            {
                // A key that is absent gives null. A null key makes TryGetValue throw
                // ArgumentNullException, which the catch also turns into null.
                bool ret = nodeMap.TryGetValue(key, out node);
                if (!ret)
                {
                    node = null;
                }
            }
            catch (Exception ex)
            {
                node = null;
            }

            return node;
        }

        public ExtraInfoNode SearchBySourceName(ExtraInfoNode parentNode, string sourceName)
        {
            string parentPath;
            if (parentNode != null)
            {
                parentPath = parentNode.Path;
            }
            else
            {
                parentPath = "";
            }

            // Returns the first match in the dictionary's enumeration order. Several nodes under
            // the same parent with the same source name are not told apart.
            foreach (string key in nodeMap.Keys)
            {
                if (nodeMap[key].SourceName == sourceName)
                {
                    // The key must equal the parent path or continue it after a backslash, so a
                    // parent path "0\1" does not match the key "0\10\2". An empty parent path
                    // accepts any key.
                    if ((parentPath == "") || (key == parentPath) ||

                        (key.StartsWith(parentPath + "\\")))
                    {
                        return nodeMap[key];
                    }
                }
            }

            return null;
        }

        public ExtraInfoNode SearchByTargetName(ExtraInfoNode parentNode, string targetName)
        {
            string parentPath;
            if (parentNode != null)
            {
                parentPath = parentNode.Path;
            }
            else
            {
                parentPath = "";
            }

            foreach (string key in nodeMap.Keys)
            {
                if (nodeMap[key].TargetName == targetName)
                {
                    // Uses the same parent-path test as the source-name search, but compares
                    // TargetName.
                    if ((parentPath == "") || (key == parentPath) ||

                        (key.StartsWith(parentPath + "\\")))
                    {
                        return nodeMap[key];
                    }
                }
            }

            return null;
        }

        public void Clear()
        {
            nodeMap.Clear();
        }
    }
}
