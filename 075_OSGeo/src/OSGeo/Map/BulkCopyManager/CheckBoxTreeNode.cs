/*
 * Provides a tree node with a three-valued check state (unchecked, partly checked, checked) and a
 * NodeType that selects its icon. The node leaves change notification to its owning
 * CheckBoxTreeView. Setting State first calls the tree's before-change hook with the new value,
 * then stores it, then calls the after-change hook with the old value. The node must be attached
 * to a CheckBoxTreeView before State is set, because the setter casts TreeView.
 */
using System;
using System.Windows.Forms;

namespace OSGeo.Map.BulkCopyManager
{
    /// <summary>
    /// 树形节点类型
    /// </summary>
    public class CheckBoxTreeNode : TreeNode
    {
        /// <summary>
        /// 节点选中状态枚举
        /// </summary>
        public enum CheckState
        {
            /// <summary>
            /// 未选中
            /// </summary>
            Unchecked,
            /// <summary>
            /// 部分选中
            /// </summary>
            PatialChecked,
            /// <summary>
            /// 选中
            /// </summary>
            Checked
        }

        /// <summary>
        /// 树形节点类型
        /// </summary>
        private NodeType type;
        /// <summary>
        /// 节点状态
        /// </summary>
        private CheckState checkState;

        public NodeType Type
        {
            get 
            {
                return type; 
            }
            set 
            {
                type = value;
            }
        }

        /// <summary>
        /// 构造函数初始化
        /// </summary>
        /// <param name="text">节点名称</param>
        /// <param name="type">节点类型</param>
        public CheckBoxTreeNode(string text, NodeType type) : base(text)
        {
            // Name and Text both take the display text, so the node can be found by key with the
            // same string it shows.
            this.Name = text;

            this.Text = text;

            // The indexes point into the tree's ImageList. A Layer shares index 2 with a Class,
            // both property kinds share 3, and both geometry kinds share 4. A NodeType that is not
            // listed leaves both indexes at their defaults.
            switch (type)
            {
                case NodeType.Schema:
                    this.ImageIndex = 0;
                    this.SelectedImageIndex = 0;
                    break;
                case NodeType.Table:
                    this.ImageIndex = 1;
                    this.SelectedImageIndex = 1;
                    break;
                case NodeType.Class:
                    this.ImageIndex = 2;
                    this.SelectedImageIndex = 2;
                    break;
                case NodeType.Property:
                case NodeType.LayerProperty:
                    this.ImageIndex = 3;
                    this.SelectedImageIndex = 3;
                    break;
                case NodeType.Geometry:
                case NodeType.LayerGeometryProperty:
                    this.ImageIndex = 4;
                    this.SelectedImageIndex = 4;
                    break;
                case NodeType.Layer:
                    this.ImageIndex = 2;
                    this.SelectedImageIndex = 2;
                    break;
                case NodeType.Survey:
                    this.ImageIndex = 5;
                    this.SelectedImageIndex = 5;
                    break;
                case NodeType.SurveyPointClass:
                    this.ImageIndex = 6;
                    this.SelectedImageIndex = 6;
                    break;
                case NodeType.LayerHolder:
                    this.ImageIndex = 7;
                    this.SelectedImageIndex = 7;
                    break;
                case NodeType.Join:
                    this.ImageIndex = 8;
                    this.SelectedImageIndex = 8;
                    break;
                case NodeType.Calculated:
                    this.ImageIndex = 9;
                    this.SelectedImageIndex = 9;
                    break;
            }
            
            this.type = type;
            
            // New nodes start unchecked, and this assignment bypasses the State setter, so no tree
            // notification fires during construction.
            this.checkState = CheckState.Unchecked;
        }

        public CheckState State
        {
            get
            {
                return checkState;
            }

            set
            {
                // If the node has no tree, tree is null and the next call throws; if the tree is
                // of another type, the cast throws.
                CheckBoxTreeView tree = (CheckBoxTreeView)TreeView;
                
                tree.NotifyBeforeNodeCheckStateChange(this, value);
                
                CheckState old = this.checkState;

                checkState = value;
                
                // The after-change hook receives the previous state while the node already holds
                // the new one, so a handler can compare the two. Both hooks fire even when the new
                // value equals the current state.
                tree.NotifyAfterNodeCheckStateChange(this, old);
            }
        }
    }   
}
