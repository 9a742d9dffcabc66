/*
 * Holds the state of one toolbox category: its name, its MapToolboxCategory, a list of types,
 * whether its toolbox items have been loaded, and the ListBox assigned to it. The name, category
 * and type list are set only by the constructor, while the loaded flag and the list box can be
 * changed later through their setters.
 */
using System;
using System.Collections.Generic;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using System.Windows.Forms.Design;
using System.Workflow.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Services
{
    class CategoryInfo
    {
        private string categoryName;
        public string CategoryName
        {
            get
            {
                return categoryName;
            }
        }
        private bool toolBoxItemLoaded;
        public bool ToolBoxItemLoaded
        {
            get
            {
                return toolBoxItemLoaded;
            }
            set
            {
                toolBoxItemLoaded = value;
            }
        }
        private MapToolboxCategory toolBoxCategory;
        public MapToolboxCategory ToolBoxCategory
        {
            get
            {
                return toolBoxCategory;
            }
        }

        /// <summary>
        /// The constructor stores the caller's list reference as it is, so changes made to that
        /// list later are visible through Types.
        /// </summary>
        private List<Type> types;
        public List<Type> Types
        {
            get
            {
                return types;
            }
        }
        private System.Windows.Forms.ListBox wfListBox;
        public System.Windows.Forms.ListBox WFListBox
        {
            get 
            {
                return wfListBox;
            }
            set
            {
                wfListBox = value;
            }
         }
        public CategoryInfo(string categoryName, bool toolBoxItemLoaded , MapToolboxCategory toolBoxCategory,List<Type> types)
            : base()
        {

            this.categoryName = categoryName;
            this.toolBoxItemLoaded = toolBoxItemLoaded;
            this.toolBoxCategory = toolBoxCategory;
            this.types = types;
        }
    }
}
