/*
 * Keeps a rule string and an ordered list of tab IDs, stored as one semicolon-separated string.
 * Tabs splits that string, and Contains, Append, Remove and Insert read or rebuild it using
 * ordinal, case-sensitive comparison. Every rebuild goes through the RibbonSelectorTabs setter,
 * which bumps the revision only when the text changes. For example, appending "C" to "A;B" stores
 * "A;B;C".
 */
using System;
using System.Xml.Serialization;
using System.Collections;
using Autodesk.AutoCAD.Customization;

namespace Autodesk.AutoCAD.Customization
{
    public class RibbonTabSelector : RibbonItem
    {
        internal RibbonTabSelector() : base(null)
        {
        }

        /// <summary>
        /// Both constructors are internal, so outside code cannot create selectors directly.
        /// </summary>
        internal RibbonTabSelector(RibbonRoot ribbonRoot) : base(ribbonRoot)
        {
        }

        private string msRule;
        public string Rule
        {
            get 
            {
                return msRule;
            }
            set
            {
                if (Rule != value)
                {
                    msRule = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Starts as an empty string so that Tabs can split it on a fresh instance.
        /// </summary>
        private string msTabs = "";
        internal string RibbonSelectorTabs
        {
            get
            {
                return msTabs;
            }
            set
            {
                if (RibbonSelectorTabs != value)
                {
                    msTabs = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// RemoveEmptyEntries drops empty segments, so "A;;B;" yields ["A","B"]. A new array is
        /// built on every read.
        /// </summary>
        public string[] Tabs
        {
            get
            {
                char[] sSeperator = { ';' };
                string[] sIds = RibbonSelectorTabs.Split(sSeperator, StringSplitOptions.RemoveEmptyEntries);
                return sIds;
            }
        }

        private void CopyProperties(RibbonItem source)
        {
            // Copies Rule and the raw tab string through their setters. A source of another type
            // is ignored.
            RibbonTabSelector ribbonSlectorItem = source as RibbonTabSelector;
            if (ribbonSlectorItem == null)
            {
                return;
            }
            Rule = ribbonSlectorItem.Rule;
            RibbonSelectorTabs = ribbonSlectorItem.RibbonSelectorTabs;
        }

        public override void CopyFrom(RibbonItem source)
        {
            base.CopyFrom(source);
            CopyProperties(source);
        }

        public override void Replace(CustomizationElement element)
        {
            base.Replace(element);
            // A wrong type throws InvalidCastException after base.Replace has already run.
            RibbonTabSelector ribbonSlectorItem = element as RibbonTabSelector;
            if (ribbonSlectorItem == null)
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
            CopyProperties(ribbonSlectorItem);
        }

        /// <summary>
        /// Null or empty IDs are never contained. Matching is ordinal and case-sensitive, so "a"
        /// does not match "A".
        /// </summary>
        public bool Contains(string sId)
        {
            if (string.IsNullOrEmpty(sId))
            {
                return false;
            }
            string[] sTabs = Tabs;
            foreach (string tab in sTabs)
            {
                if (string.CompareOrdinal(sId, tab) == 0)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Refuses empty and duplicate IDs by returning false. An empty list becomes just the ID;
        /// otherwise the ID is appended after a separator. For example, "A;B" plus "X" gives
        /// "A;B;X".
        /// </summary>
        public bool Append(string sId)
        {
            if (string.IsNullOrEmpty(sId))
            {
                return false;
            }
            if (Contains(sId))
                return false;
            if (string.IsNullOrEmpty(RibbonSelectorTabs))
            {
                RibbonSelectorTabs = sId;
            }
            else
            {
                RibbonSelectorTabs = string.Format("{0};{1}", RibbonSelectorTabs, sId);
            }
            return true;
        }

        /// <summary>
        /// Rebuilds the list without every entry equal to sId, then trims a trailing separator. For
        /// example, removing "C" from "A;B;C" builds "A;B;" and stores "A;B". It returns true for
        /// any non-empty sId, even one that was absent; in that case the string is only normalized.
        /// </summary>
        public bool Remove(string sId)
        {
            if (string.IsNullOrEmpty(sId))
            {
                return false;
            }
            string[] sTabs = Tabs;
            if (sTabs == null)
            {
                return false;
            }
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            for (int i = 0; i < sTabs.Length; i++)
            {
                if (string.CompareOrdinal(sId, sTabs[i]) != 0)
                {
                    if (!string.IsNullOrEmpty(sTabs[i]))
                    {
                        sb.Append(sTabs[i]);
                        if (i != sTabs.Length - 1)
                            sb.Append(';');
                    }
                }
            }
            string sNew = sb.ToString();
            RibbonSelectorTabs = sNew.TrimEnd(new char[] { ';' });
            return true;
        }

        /// <summary>
        /// Requires sId to be absent and sInsertBefore to be present, and returns false otherwise.
        /// The new ID goes before the first match. For example, inserting "X" before "B" in "A;B"
        /// gives "A;X;B".
        /// </summary>
        public bool Insert(string sId, string sInsertBefore)
        {
            if (string.IsNullOrEmpty(sId) || string.IsNullOrEmpty(sInsertBefore))
            {
                return false;
            }
            if (Contains(sId))
            {
                return false;
            }
            if (!Contains(sInsertBefore))
            {
                return false;
            }
            ArrayList llTabs = new ArrayList(Tabs);
            if (llTabs == null)
            {
                return false;
            }
            int index = -1;
            for (int i = 0; i < llTabs.Count; i++)
            {
                if (string.CompareOrdinal(sInsertBefore, llTabs[i] as string) == 0)
                {
                    index = i;
                    break;
                }
            }
            if (index >= 0)
            {
                llTabs.Insert(index, sId);
                System.Text.StringBuilder sb = new System.Text.StringBuilder();
                for (int i = 0; i < llTabs.Count; i++)
                {
                    sb.Append(llTabs[i]);
                    if (i != llTabs.Count - 1)
                        sb.Append(';');
                }
                RibbonSelectorTabs = sb.ToString();
                return true;
            }
            return false;
        }

        internal override void PostProcess(ElementBase parent)
        {
            base.PostProcess(parent);
        }

        /// <summary>
        /// Element IDs for selectors start with "RBN" followed by UserPrefix().
        /// </summary>
        internal override string GetUIDPrefix()
        {
            return "RBN" + UserPrefix();
        }

        /// <summary>
        /// Empty on purpose in effect: neither the base properties nor any selector properties are
        /// shown.
        /// </summary>
        public override void FillPropertyBag(IPropertyBag bag)
        {
        }


    }
}
