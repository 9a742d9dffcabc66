/*
 * Carries event data that pairs a CheckBoxTreeNode with one check state, for handlers of node
 * check-state changes. Whether that state is the one being set or the one replaced depends on the
 * code that builds the object, and both properties stay writable after construction.
 */
using System;

namespace OSGeo.Map.BulkCopyManager
{
    /// <summary>
    /// 树形节点状态改变参数设置
    /// </summary>
    public class CheckBoxTreeNodeStateChangeEventArgs : EventArgs
    {
        private CheckBoxTreeNode.CheckState state;
        private CheckBoxTreeNode node;

        public CheckBoxTreeNode.CheckState State
        {
            get 
            {
                return state; 
            }
            set 
            {
                state = value; 
            }
        }

        public CheckBoxTreeNode Node
        {
            get 
            {
                return node; 
            }
            set 
            {
                node = value;
            }
        }

        /// <summary>
        /// 构造函数初始化
        /// </summary>
        /// <param name="node">树形节点</param>
        /// <param name="state">选中状态</param>
        public CheckBoxTreeNodeStateChangeEventArgs(CheckBoxTreeNode node, CheckBoxTreeNode.CheckState state)
        {
            this.node = node;
            this.state = state;
        }
    }
}
