using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Web;
using Renritor.Forms.Events;
using Renritor.Forms.Ui.Interfaces;
using Page = Renritor.Forms.Web.Page;

namespace Renritor.Forms
{
    /// <summary>
    /// A tree of nodes. The browser expands and collapses a node (a node not loaded yet is loaded
    /// first, see <see cref="TreeNode.LazyLoad"/>), clicks it and chooses from its context menu; each
    /// comes back as the node's event.
    /// </summary>
    public class TreeView : Control
    {
        private readonly TreeNodeCollection nodes;
        private TreeNode selectedNode;

        public TreeView()
        {
            nodes = new TreeNodeCollection(null);
        }

        public TreeNodeCollection Nodes
        {
            get { return nodes; }
        }

        /// <summary>The chosen node; setting it (even to the same node) raises <see cref="SelectedNodeSet"/>.</summary>
        public TreeNode SelectedNode
        {
            get { return selectedNode; }
            set
            {
                selectedNode = value;
                EventHandler handler = SelectedNodeSet;
                if (handler != null)
                    handler(this, EventArgs.Empty);
            }
        }

        public event EventHandler SelectedNodeSet;

        /// <summary>The designer's filter of the nodes' context menus.</summary>
        public Hashtable MenuFilter { get; set; }

        public new TreeViewWeb Web
        {
            get { return (TreeViewWeb)base.Web; }
        }

        protected override ControlWeb CreateWeb()
        {
            return new TreeViewWeb();
        }

        protected override Ui.Web.Control CreateGui()
        {
            return new TreeViewGui(this);
        }

        private class TreeViewGui : Ui.Web.Control
        {
            private readonly TreeView tree;

            public TreeViewGui(TreeView tree)
                : base(tree)
            {
                this.tree = tree;
            }

            public override void Render(Page page)
            {
                page.WriteLine("<ul class='" + (tree.Web.Flat ? "TreeView Flat" : "TreeView") + "'>");
                foreach (TreeNode node in tree.nodes)
                    RenderNode(page, node);
                page.WriteLine("</ul>");
            }

            private void RenderNode(Page page, TreeNode node)
            {
                page.Register(node);
                page.Write("<li>");
                if (node.HasChildren)
                    page.Write("<a href='#' class='Expander' onclick='" + Attribute(EventScript(node, node.Expanded ? TreeNode.Collapse : TreeNode.Expand)) + "'>" + (node.Expanded ? "-" : "+") + "</a>");
                if (!string.IsNullOrEmpty(node.PictureFile))
                    page.Write("<img src='Pics/" + Attribute(Path.HasExtension(node.PictureFile) ? node.PictureFile : node.PictureFile + ".gif") + "' alt=''>");
                string menu = string.Empty;
                if (node.ContextMenu != null && node.ContextMenu.MenuItems.Count > 0)
                    menu = " oncontextmenu='return WebFormsMenu(\"" + node.ContextMenu.Guid + "\",event);'";
                string selected = node == tree.selectedNode ? " class='Selected'" : string.Empty;
                if (node.Clickable)
                    page.Write("<a href='#'" + selected + " onclick='" + Attribute(EventScript(node, TreeNode.ClickValue)) + "'" + menu + ">" + Html(node.Text) + "</a>");
                else
                    page.Write("<span" + selected + menu + ">" + Html(node.Text) + "</span>");
                if (menu.Length > 0)
                    node.ContextMenu.Render(page);
                page.WriteLine(string.Empty);
                if (node.Expanded && node.Nodes.Count > 0)
                {
                    page.WriteLine("<ul>");
                    foreach (TreeNode child in node.Nodes)
                        RenderNode(page, child);
                    page.WriteLine("</ul>");
                }
                page.WriteLine("</li>");
            }
        }
    }

    /// <summary>How a tree looks in the browser.</summary>
    public class TreeViewWeb : ControlWeb
    {
        /// <summary>Whether the tree is drawn without its connecting lines.</summary>
        public bool Flat { get; set; }
    }

    /// <summary>A node of a tree: its text, picture, the object it stands for, its child nodes and context menu.</summary>
    public class TreeNode : IWebEventTarget
    {
        internal const string Expand = "Expand";
        internal const string Collapse = "Collapse";
        internal const string ClickValue = "Click";
        private readonly TreeNodeCollection nodes;
        private bool expanded;

        public TreeNode()
        {
            nodes = new TreeNodeCollection(this);
            Guid = System.Guid.NewGuid().ToString();
            Text = string.Empty;
        }

        public string Guid { get; private set; }

        public TreeNodeCollection Nodes
        {
            get { return nodes; }
        }

        /// <summary>The node holding this one; null for a node at the tree's top.</summary>
        public TreeNode ParentNode { get; internal set; }

        public string Text { get; set; }

        public object Tag { get; set; }

        /// <summary>The node's picture (a name of the site's pictures, .gif where it has no extension).</summary>
        public string PictureFile { get; set; }

        /// <summary>Whether a click on the node raises <see cref="Click"/>.</summary>
        public bool Clickable { get; set; }

        /// <summary>Whether the child nodes are there; a node not loaded raises <see cref="LazyLoad"/> when it is expanded.</summary>
        public bool IsLoaded { get; set; }

        /// <summary>Whether the node shows as one with children before they are loaded.</summary>
        public bool ForceHadChildren { get; set; }

        public Menu ContextMenu { get; set; }

        /// <summary>Whether the child nodes show; expanding a node not loaded raises <see cref="LazyLoad"/> first.</summary>
        public bool Expanded
        {
            get { return expanded; }
            set
            {
                if (value && !IsLoaded)
                {
                    EventHandler handler = LazyLoad;
                    if (handler != null)
                        handler(this, EventArgs.Empty);
                }
                expanded = value;
            }
        }

        internal bool HasChildren
        {
            get { return nodes.Count > 0 || ForceHadChildren && !IsLoaded; }
        }

        public event EventHandler Click;

        /// <summary>The node is expanded before its child nodes are loaded: the handler adds them and sets <see cref="IsLoaded"/>.</summary>
        public event EventHandler LazyLoad;

        /// <summary>The browser expanded, collapsed or clicked the node.</summary>
        public void OnWebEvent(string value)
        {
            if (value == Expand)
                Expanded = true;
            else if (value == Collapse)
                Expanded = false;
            else if (value == ClickValue && Clickable)
            {
                EventHandler handler = Click;
                if (handler != null)
                    handler(this, EventArgs.Empty);
            }
        }
    }

    /// <summary>The child nodes of a tree or a node.</summary>
    public class TreeNodeCollection : IEnumerable<TreeNode>
    {
        private readonly List<TreeNode> nodes = new List<TreeNode>();
        private readonly TreeNode owner;

        internal TreeNodeCollection(TreeNode owner)
        {
            this.owner = owner;
        }

        public int Count
        {
            get { return nodes.Count; }
        }

        public TreeNode this[int index]
        {
            get { return nodes[index]; }
        }

        public void Add(TreeNode node)
        {
            nodes.Add(node);
            node.ParentNode = owner;
        }

        public void Remove(TreeNode node)
        {
            if (nodes.Remove(node))
                node.ParentNode = null;
        }

        public void Clear()
        {
            foreach (TreeNode node in nodes)
                node.ParentNode = null;
            nodes.Clear();
        }

        public IEnumerator<TreeNode> GetEnumerator()
        {
            return nodes.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>A context menu: shown where the user asks for it (a right click), its items send their click back.</summary>
    public class Menu
    {
        private readonly MenuItemCollection menuItems = new MenuItemCollection();

        public Menu()
        {
            Guid = System.Guid.NewGuid().ToString();
        }

        public string Guid { get; private set; }

        public MenuItemCollection MenuItems
        {
            get { return menuItems; }
        }

        /// <summary>Writes the menu, hidden until asked for, with its items.</summary>
        public void Render(Page page)
        {
            page.Write("<ul id='" + Guid + "' class='ContextMenu' style='display:none;position:absolute;z-index:10'>");
            foreach (MenuItem item in menuItems)
            {
                page.Register(item);
                if (item.Enabled)
                    page.Write("<li><a href='#' onclick='" + Tools.ToHtmlAttribute(Control.EventScript(item, string.Empty)) + "'>" + HttpUtility.HtmlEncode(item.Text) + "</a></li>");
                else
                    page.Write("<li class='Disabled'>" + HttpUtility.HtmlEncode(item.Text) + "</li>");
            }
            page.Write("</ul>");
        }
    }

    /// <summary>The items of a menu.</summary>
    public class MenuItemCollection : IEnumerable<MenuItem>
    {
        private readonly List<MenuItem> items = new List<MenuItem>();

        public int Count
        {
            get { return items.Count; }
        }

        public MenuItem this[int index]
        {
            get { return items[index]; }
        }

        public void Add(MenuItem item)
        {
            items.Add(item);
        }

        public void Clear()
        {
            items.Clear();
        }

        public IEnumerator<MenuItem> GetEnumerator()
        {
            return items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>An item of a menu; a click in the browser raises <see cref="Click"/> while it is enabled.</summary>
    public class MenuItem : IWebEventTarget
    {
        public MenuItem()
        {
            Guid = System.Guid.NewGuid().ToString();
            Enabled = true;
        }

        public string Guid { get; private set; }

        public string Text { get; set; }

        public object Tag { get; set; }

        public bool Enabled { get; set; }

        public event MenuItemClickEventHandler Click;

        public void OnWebEvent(string value)
        {
            MenuItemClickEventHandler handler = Click;
            if (Enabled && handler != null)
                handler(this, new MenuItemClickEventArgs());
        }
    }
}
