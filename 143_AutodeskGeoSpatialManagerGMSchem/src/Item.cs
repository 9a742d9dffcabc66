/*
 * Base for nodes of a named tree: each node keeps its parent, ordered children, name, description
 * and created/modified flags. A static dictionary maps each node's dot-separated name path to the
 * node, so LocateItem can find any registered node by full name. Constructors given a parent link
 * and register the node. Renaming, Detach and Attach unregister and re-register the whole subtree,
 * so the paths follow the tree. Subclasses supply commands, visitor handling, tree-node creation
 * and the child type name used for default names.
 */
using System;
using System.Collections.Generic;
using System.Text;

using System.Windows.Forms;
using System.Collections;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public abstract class Item
    {
        /// <summary>
        /// Upper bound on the trimmed description length, checked by ValidateDesc.
        /// </summary>
        public const int MAX_DESC_LEN = 255;
        private Item m_parent;
        /// <summary>
        /// Set together with m_parent, but Detach clears only m_parent, so WeakParent still refers
        /// to the former parent after detaching.
        /// </summary>
        private Item weakParent;
        /// <summary>
        /// Shared by all instances and pre-incremented by every construction, so the first key is
        /// "1" and later keys differ within one run.
        /// </summary>
        private static int m_seed = 0;
        private ArrayList m_child;
        private string m_key;
        private string m_internalName;
        private string m_name;
        private string m_desc;
        private bool m_isCreated;
        protected bool m_isModified;
        protected bool m_isPhysicalMappingModified;
        /// <summary>
        /// Set only when the node is constructed with isCreated true; otherwise it stays null.
        /// </summary>
        private string _originalName;

        public abstract String[] EnumerateCommands();

        public abstract bool Accept(IVisitor visitor,
                           OperatorMode mode, params object[] args);

        public abstract String ChildTypeName
        {
            get;
        }

        public abstract ItemTreeNode CreateTreeNode();

        public Item WeakParent
        {
            get { return (weakParent); }
            set { weakParent = value;}
        }

        /// <summary>
        /// Registration happens in the chained constructor using Name, so the registered path is
        /// built from the display name, not from internalName.
        /// </summary>
        protected Item(Item parent, string internalName, string name, string desc, bool isCreated)
            : this(parent, name, desc, isCreated)
        {
            this.m_internalName = internalName;
        }

        /// <summary>
        /// The chained constructor runs first, so key and name exist before linking. A duplicate
        /// path makes Dictionary.Add throw; the error goes to the error handler, the earlier node
        /// keeps the entry, and this node still joins its parent's children.
        /// </summary>
        protected Item(Item parent, string name, string desc, bool isCreated)
            : this(name, desc, isCreated)
        {
            weakParent = m_parent = parent;
            if (m_parent != null)
            {
                m_parent.AddChild(this);
                try
                {
                    _itemMapping.Add(this.GetPath('.'), this);
                }
                catch (Exception e)
                {
                    GMErrorHandler.Instance().HandleError(this, e.Message);
                }
            }
        }

        protected Item(string internalName, string name, string desc, bool isCreated)
            : this(name, desc, isCreated)
        {
            this.m_internalName = internalName;
        }

        /// <summary>
        /// With isCreated false the node starts marked modified; with true it starts unmodified and
        /// records its name as OriginalName.
        /// </summary>
        protected Item(string name, string desc, bool isCreated)
        {
            weakParent = m_parent = null;
            m_child = new ArrayList();
            m_internalName = name;
            m_name = name;
            m_desc = desc;
            m_key = Convert.ToString(++ m_seed);
            m_isCreated = isCreated;
            m_isModified = !isCreated;
            if (isCreated)
            {
                _originalName = name;
            }
        }

        public string OriginalName
        {
            get { return _originalName; }
        }

        public bool IsCreated
        {
            get { return (m_isCreated); }
            // Propagates the new value to every descendant.
            set 
            {
                m_isCreated = value;
                foreach (Item child in this.Children)
                {
                    child.IsCreated = value;
                }
            }
        }

        public bool IsModified
        {
            get { return (m_isModified); }
            set { m_isModified = value; }
        }

        /// <summary>
        /// Clears or sets the flag on descendants first, then on this node.
        /// </summary>
        public void SetCascadModified(bool isModified)
        {
            foreach (Item child in this.Children)
            {
                child.SetCascadModified(isModified);
            }
            this.IsModified = isModified;
        }

        /// <summary>
        /// Depth-first search that stops at the first modified node in the subtree.
        /// </summary>
        public bool IsCascadModified
        {
            get
            {
                if (this.IsModified)
                {
                    return true;
                }

                foreach (Item child in this.Children)
                {
                    if (child.IsCascadModified)
                    {
                        return true;
                    }
                }
                return false;
            }
        }

        public bool IsPhysicalMappingModified
        {
            get { return (m_isPhysicalMappingModified); }
            set { m_isPhysicalMappingModified = value; }
        }

        /// <summary>
        /// Same depth-first early-exit search as IsCascadModified, over the physical-mapping flag.
        /// </summary>
        public bool IsPhysicalMappingCascadeModified
        {
            get
            {
                if (this.IsPhysicalMappingModified)
                {
                    return true;
                }

                foreach (Item child in this.Children)
                {
                    if (child.IsPhysicalMappingCascadeModified)
                    {
                        return true;
                    }
                }
                return false;
            }
        }

        public string InternalName
        {
            get { return (m_internalName); }
            internal set { m_internalName = value; }
        }

        public string Key
        {
            get { return (m_key); }
        }

        public virtual string Name
        {
            get { return (m_name); }
            // The node and its subtree are unregistered under the old paths before the assignment
            // and re-registered under the new ones, because descendant paths include this name.
            // Renaming "A" under "S" to "B" moves "S.A" and "S.A.x" to "S.B" and "S.B.x";
            // assigning the same name skips both steps.
            set
            {
                Boolean namechanged = value != m_name;
                if (namechanged) 
                {
                    DeleteItemFromMapping(this);
                }
                m_name = value;
                if (namechanged)
                {
                    AddItemToMapping(this);
                }                
            }
        }

        public string Description
        {
            get { return (m_desc); }
            set { m_desc = value; }
        }

        /// <summary>
        /// Keys 1, 3 and 7 from root down, with '/', give "1/3/7".
        /// </summary>
        public string GetKeyPath(char delimiter)
        {
            StringBuilder sb = new StringBuilder(this.Key);

            for (Item parent = this.Parent; parent != null; parent = parent.Parent)
            {
                sb.Insert(0, parent.Key + delimiter);
            }

            return sb.ToString();
        }

        /// <summary>
        /// Name path for "x" under "A" under root "S", with '.', is "S.A.x", the form used as
        /// dictionary key.
        /// </summary>
        public string GetPath(char delimiter)
        {
            StringBuilder sb = new StringBuilder(this.Name);

            for (Item parent = this.Parent; parent != null; parent = parent.Parent)
            {
                sb.Insert(0, parent.Name + delimiter);
            }

            return sb.ToString();
        }

        public Item Parent
        {
            get { return (m_parent); }
        }

        /// <summary>
        /// Returns a copy, so callers may detach or attach children while looping over it.
        /// </summary>
        public Item[] Children
        {
            get
            {
                Item[] children = new Item[m_child.Count];
                m_child.CopyTo(children);
                return (children);
            }
        }

        /// <summary>
        /// Unregistering comes before RemoveChild and clearing m_parent, because GetPath needs the
        /// parent chain to rebuild the registered path. The former parent is marked modified.
        /// </summary>
        public virtual void Detach()
        {
            if (m_parent != null)
            {
                DeleteItemFromMapping(this);
                m_parent.RemoveChild(this);
                m_parent.IsModified = true;
            }
            m_parent = null;
        }

        /// <summary>
        /// parent must not be null, since AddChild is called on it. Any current parent is left
        /// first, then the new parent is marked modified and the subtree is registered under its
        /// new paths.
        /// </summary>
        public void Attach(Item parent)
        {
            this.Detach();
            weakParent = m_parent = parent;
            m_parent.AddChild(this);
            m_parent.IsModified = true;
            AddItemToMapping(this);
        }

        /// <summary>
        /// Takes the highest number found among children plus one. With ChildTypeName "Class" and
        /// children "Class2", "Class5.x" and "Other", the numbers are 2, 5 and 0, giving "Class6".
        /// </summary>
        public string NewDefaultName
        {
            get
            {
                int number = 0;

                foreach (Item child in this.Children)
                {
                    string childName = child.Name;
                    int childOrder = getNumber(this.ChildTypeName, childName);

                    if (childOrder > number)
                        number = childOrder;
                }

                return this.ChildTypeName + (number + 1);
            }
        }

        /// <summary>
        /// Parses the digits after the prefix length, up to the first '.' if any. For "Class5.x"
        /// the index is 6 and Substring(5, 1) is "5". Too-short or non-numeric text makes Substring
        /// or Parse throw, which yields 0.
        /// </summary>
        private int getNumber(string prefix, string name)
        {
            try
            {
                int index = name.IndexOf(".");
                if (index != -1)
                    return int.Parse(name.Substring(
                        prefix.Length,
                        index - prefix.Length));
                else
                    return int.Parse(name.Substring(prefix.Length));
            }
            catch (Exception )
            {
                return 0;   //Nothing is found or error happens.
            }
        }

        /// <summary>
        /// Returns the first non-null stack from the ancestors' overrides, nearest first. This base
        /// never supplies one for the node itself, and each ancestor call walks further up on its
        /// own.
        /// </summary>
        public virtual CommandStack GetCommandStatck()
        {
            CommandStack stack = null;
            for (Item parent = this.Parent; parent != null; parent = parent.Parent)
            {
                stack = parent.GetCommandStatck();
                if (stack != null)
                    return stack;
            }

            return null;
        }

        private void AddChild(Item child)
        {
            m_child.Add(child);
        }

        /// <summary>
        /// Compares by reference and removes only the first match. Returning right after Remove
        /// avoids continuing an enumerator over a changed list.
        /// </summary>
        private bool RemoveChild(Item child)
        {
            foreach (Item ch in m_child)
            {
                if (ch == child)
                {
                    m_child.Remove(ch);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Checks strict ancestors only, so a node is not its own ancestor. A null argument gives
        /// false.
        /// </summary>
        public bool IsAncestor(Item ancestor)
        {
            if (ancestor == null)
                return false;

            for (Item parent = this.Parent; parent != null; parent = parent.Parent)
            {
                if (parent.Equals(ancestor))
                    return true;
            }

            return false;
        }

        public bool isDescendant(Item descendant)
        {
            if (descendant == null)
                return false;

            return descendant.IsAncestor(this);
        }

        /// <summary>
        /// Trims first, so whitespace-only input is ErrEmpty. An empty name is reported before
        /// reserved characters. If '.' were reserved, " a.b " would give ErrSpecialCharacter.
        /// </summary>
        public virtual NameValidatingError ValidateName(string input)
        {
            string sname = input.Trim();

            if (sname.Length == 0)
                return NameValidatingError.ErrEmpty;

            string reservedSpecialCharacters =
                SchemaEditorForm.ProviderCapabilities.ReservedCharactersForName;

            int length = sname.Length;
            for (int i = 0; i < length; i ++ )
            {
                if (reservedSpecialCharacters.Contains(sname[i].ToString()))
                    return NameValidatingError.ErrSpecialCharacter;
            }

            return NameValidatingError.ErrNone;
        }

        /// <summary>
        /// Accepts any input in the base; subclasses may override.
        /// </summary>
        public virtual NameValidatingError ValidatePhysicalElementName(string input)
        {
            return NameValidatingError.ErrNone;
        }

        /// <summary>
        /// Length is measured after trimming: 260 characters including 10 surrounding spaces count
        /// as 250 and pass.
        /// </summary>
        public virtual DescValidatingError ValidateDesc(string input)
        {
            string desc = input.Trim();

            if (desc.Length > MAX_DESC_LEN)
                return DescValidatingError.ErrTooLong;

            return DescValidatingError.ErrNone;
        }

        #region Mapping FDO Item Name Map Model Element

        /// <summary>
        /// Shared by all items; InitializeItemMapping empties it.
        /// </summary>
        private static Dictionary<string, Item> _itemMapping =
            new Dictionary<string, Item>();

        public static void InitializeItemMapping()
        {
            _itemMapping.Clear();
        }

        /// <summary>
        /// A missing or null name throws inside the try, and the catch turns it into null.
        /// </summary>
        public static Item LocateItem(String fullname)
        {
            try
            {
                return _itemMapping[fullname];
            }
            catch (Exception )
            {
                return null;
            }
        }

        private static void DeleteItem(String fullname)
        {
            try
            {
                _itemMapping.Remove(fullname);
            }
            catch (Exception )
            {
            }
        }

        /// <summary>
        /// Each node is added before its children. A duplicate path is reported for that node and
        /// the recursion continues with its children.
        /// </summary>
        private static void AddItemToMapping(Item item)
        {
            try
            {
                _itemMapping.Add(item.GetPath('.'), item);
            }
            catch (Exception e)
            {
                GMErrorHandler.Instance().HandleError(item, e.Message);
            }
            foreach (Item child in item.Children)
            {
                AddItemToMapping(child);
            }
        }

        /// <summary>
        /// Children are removed first. An entry is removed only if it maps to this very node, so a
        /// node whose registration failed as a duplicate cannot remove another node's entry.
        /// </summary>
        private static void DeleteItemFromMapping(Item item)
        {
            foreach (Item child in item.Children)
            {
                DeleteItemFromMapping(child);
            }
            string path = item.GetPath('.');
            if (object.ReferenceEquals(LocateItem(path), item))
            {
                DeleteItem(path);
            }
        }

        #endregion
    }
}
