/*
 * Holds the parameters of a bulk copy as plain data: a source and a target feature source string,
 * plus a list of items that each name one source schema and the classes under it to copy. Neither
 * type validates what it is given, and the setters store references as passed, so assigning null
 * to Items or Classes leaves that collection null. The constructors pre-create empty collections,
 * so a fresh object can be appended to directly.
 */
using System.Collections.Generic;
using System.Collections;

namespace OSGeo.Map.BulkCopyManager
{
    /// <summary>
    /// 批量复制参数
    /// </summary>
    public class BulkCopyConfiguration
    {
        /// <summary>
        /// 源
        /// </summary>
        private string m_fromFeatureSource;
        /// <summary>
        /// 目标
        /// </summary>
        private string m_toFeatureSource;
        /// <summary>
        /// 参数项目集合信息
        /// </summary>
        private List<BulkCopyItem> m_items;

        public string FromFeatureSource
        {
            get 
            {
                return m_fromFeatureSource; 
            }
            set 
            {
                m_fromFeatureSource = value; 
            }
        }

        public string ToFeatureSource
        {
            get 
            {
                return m_toFeatureSource; 
            }
            set 
            {
                m_toFeatureSource = value; 
            }
        }

        public List<BulkCopyItem> Items
        {
            get 
            {
                return m_items; 
            }
            set 
            {
                m_items = value; 
            }
        }

        /// <summary>
        /// 构造函数初始化
        /// </summary>
        public BulkCopyConfiguration()
        {
            // Capacity 10 only sizes the initial backing array; the list starts empty and grows
            // past ten entries as needed.
            m_items = new List<BulkCopyItem>(10);            
        }
    }

    /// <summary>
    /// 由源schema以及包含的类集合组成,有此可知要复制源的哪个schema下的哪些类
    /// </summary>
    public class BulkCopyItem
    {
        /// <summary>
        /// 源schema
        /// </summary>
        private string m_schema;
        /// <summary>
        /// schema下的类
        /// </summary>
        private ArrayList m_classes;
        
        public string Schema
        {
            get 
            {
                return m_schema; 
            }
            set 
            {
                m_schema = value; 
            }
        }

        public ArrayList Classes
        {
            get 
            {
                return m_classes; 
            }
            set 
            {
                m_classes = value; 
            }
        }

        /// <summary>
        /// 构造函数进行参数初始化
        /// </summary>
        public BulkCopyItem()
        {
            // ArrayList is untyped, so entries may be of any type and readers must cast each
            // element.
            m_classes = new ArrayList(10);
        }
    }    
}
