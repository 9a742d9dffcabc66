using System;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows.Forms.Layout;
using System.ComponentModel.Design;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.ComponentModel.Compiler;

using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Services
{
    /// <summary>
    /// Minimal toolbox service. Only item serialization and deserialization do real work. Category,
    /// cursor and support queries return fixed answers, and every member that manages or lists
    /// items throws NotImplementedException.
    /// </summary>
    public class ActivityToolboxService : IToolboxService
    {
        /// <summary>
        /// Shared instance, created on the first GetInstance call and reused afterwards. No
        /// constructor is declared, so the public default constructor can still create separate
        /// instances.
        /// </summary>
        private static ActivityToolboxService _service;

        public static ActivityToolboxService GetInstance()
        {
            if (  _service == null)
                _service = new ActivityToolboxService();
            return _service;
        }

        /// <summary>
        /// The IToolboxService is the way that a designer can intergrate with the environments
        /// toolbox.  It is not necessary that a toolbox be implemented in order to create a designer.
        /// This code can act as a start point for those who wish to use a custom toolbox.
        /// 
        /// In general, implementors of IToolboxService will provide code to store and make available tools
        /// that are needed at design time.  The tools technically do not have to be components, they can be
        /// any object from grid control to constraint drag and drop behavior.  Simply put, this becomes a 
        /// repository for target items to add custom code or change the shipping behavior of the designer.
        /// </summary>
        #region IToolboxService

        /// <summary>
        /// Retrieves the toolbox item based on the serialized state object given.
        /// This is used so that your toolbox can transfer an object across AppDomains
        /// or processes as well as just in process.
        /// </summary>
        /// <param name="serializedObject">An opaque object representing a store for 
        /// the toolbox item.</param>
        /// <param name="host">
        /// The designer host that is currently active in Visual Studio
        /// </param>
        /// <returns>
        /// ToolboxItem if the deserialization is a success Type object and if the 
        /// OLE tranport object contains the TBXITEM format</returns>
        /// This is how the item will get into the environment, whether it is control, activity, workflow, webcontrol, etc.
        /// The ToolboxItem that gets deserialized effectively adds a tool into the toolbox.  One can code their own ToolboxItem
        /// to get it to do interesting things like add aspx code to target environment...
        public ToolboxItem DeserializeToolboxItem(
            object serializedObject, IDesignerHost host)
        {
            //the Activity enters the Toolbox when the caller (WinFormsAdapter)
            //deserializes a previously serialized (PerformEditorDrop) toolboxItem
            //(ActivityToolboxItem), which contains the widget
            ToolboxItem item = null;
            // Anything that is not an IDataObject, including null, yields null instead of
            // throwing. host is never read, so both overloads behave the same.
            if (serializedObject is IDataObject)
            {
                // The lookup uses the same ToolboxItem type key that SerializeToolboxItem stores
                // under. The "as" cast returns null when that data is missing or of another type.
                item = ((IDataObject)serializedObject).GetData(typeof(ToolboxItem)) as ToolboxItem;
            }
            return item;
        }

        /// <summary>
        /// If there is no designer host, the service just tries a normal deserialization
        /// </summary>
        /// <param name="serializedObject"></param>
        /// <returns>ToolboxItem</returns>
        public ToolboxItem DeserializeToolboxItem(object serializedObject)
        {
            // Passing a null host is harmless because the two-argument overload never uses it.
            return DeserializeToolboxItem(serializedObject, null);
        }

        /// <summary>
        /// Serialize any toolboxitem by wrapping it in a DataObject. This is necessary 
        /// to support the "smart" designer features which leverage cross process interfaces 
        /// (MSHTML) to the environment.  Ideally we would like this service to be more
        /// transport oriented and be able to marshal itself around as in a VSPackage.
        /// </summary>
        /// <param name="toolboxItem">
        /// The ToolboxItem to serialize
        /// </param>
        /// <returns>Object that is the result of the serialization</returns>
        public object SerializeToolboxItem(ToolboxItem toolboxItem)
        {
            // Wraps the item in a Windows Forms DataObject under the ToolboxItem type key.
            // DeserializeToolboxItem reads it back with the same key, so the two methods must stay
            // in step.
            DataObject d = new DataObject();
            d.SetData(typeof(ToolboxItem), toolboxItem);
            return d;
        }


        /// <summary>
        /// Gets a CategoryNameCollection with the names of all existent categories.
        /// </summary>
        /// <value>Names of all categories as a CategoryNameCollection</value>
        /// This is the name of the tool box.  Some may want to have multiple tool boxes.
        public CategoryNameCollection CategoryNames
        {
            get
            {
                // A new single-entry collection is built on every read; there is exactly one
                // category.
                return new CategoryNameCollection(new string[] { "WindowWorkflow" });
            }
        }

        /// <summary>
        /// Gets or sets the selected category
        /// </summary>
        /// <value></value>
        /// SelectedCategory is the selected tab so that if/when the toolbox recieves focus
        /// it will have an initial category currently selected.
        public string SelectedCategory
        {
            get
            {
                // The getter always returns this fixed name.
                return "WindowWorkflow";
            }
            // Assigned values are discarded, so setting a category has no effect on later reads.
            set
            {
            }
        }

        /// <summary>
        /// This member does not need to be implemented to have a basic toolbox working
        /// it will simply return a null Cursor.
        /// </summary>
        /// <returns>True if success if the cursor is set OR False </returns>
        /// This method is typically called during the main window's OnQueryCursor event.
        public bool SetCursor()
        {
            // Returning false tells the designer that this service did not set the cursor, so the
            // caller keeps its own.
            return false;
        }

        /// <summary>
        /// Checks whether the toolbox item can be created on the specified serialized object.
        /// Using some sort of transport object (IDataObject will do in a pinch)
        /// we can check to see if an item is supported.
        /// </summary>
        /// <param name="serializedObject">The OLE transport object</param>
        /// <param name="filterAttributes">the filter criteria for filtering</param>
        /// <returns>
        /// True if the type is supported
        /// False if the type is not supported
        /// </returns>
        public bool IsSupported(object serializedObject, System.Collections.ICollection filterAttributes)
        {
            // Every object is reported as supported, whatever it is and whatever filter attributes
            // are passed.
            return true;
        }

        /// <summary>
        /// Checks whether the toolbox item can be created on the specified serialized object.
        /// Using some sort of transport object (IDataObject will do in a pinch)
        /// we can check to see if an item is supported.
        /// </summary>
        /// <param name="host"> null reference which is used for this kind of IToolbox</param>
        /// <param name="serializedObject">The OLE transport object</param>
        /// <returns>
        /// True if the type is supported
        /// False if the type is not supported
        /// </returns>
        public bool IsSupported(object serializedObject, IDesignerHost host)
        {
            // The host is ignored; every object is reported as supported.
            return true;
        }

        #region NotImplemented
        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// Due to the wide variety of ways to create toolbox services, it is recommended that you stick with 
        /// .NET framework types if you have at all possible.  If not, then you will have to get
        /// messy writing your own code for serialization/deserialization.  As this method is how the environment
        /// can add items that are not there when the environment starts.  
        /// 
        /// For custom items, ITBXItemCreator is better than passing in AddCreator... but option is there nonetheless.
        /// </summary>
        public void AddCreator(ToolboxItemCreatorCallback creator, string format, IDesignerHost host)
        {
            // Every member in this region throws with the same localized message, so a caller must
            // not reach any of them in normal use.
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public void AddCreator(ToolboxItemCreatorCallback creator, string format)
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// The AddLinkedToolboxItem will add additional tools to the toolbox based on the
        /// item being at design time selected.  This has been modified from VSNetSP1 because
        /// the old design proved to be forgettable:
        /// 
        /// Instead the idea is that items can be linked to the environment so that if you take
        /// an ActivityDesigner and drag it on to the form or the designer then RootWorkflow 
        /// items will appear and be available to draw connections to and from one another.
        /// It is mainly a usability feature and completely non-functional core workflow code
        /// can just use the default implementation of a RootWorkflow system.
        /// </summary>
        public void AddLinkedToolboxItem(ToolboxItem toolboxItem, string category, IDesignerHost host)
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public void AddLinkedToolboxItem(ToolboxItem toolboxItem, IDesignerHost host)
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public void AddToolboxItem(ToolboxItem toolboxItem, string category)
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public void AddToolboxItem(ToolboxItem toolboxItem)
        {
            // Both AddToolboxItem overloads throw, so items cannot be registered here. An item
            // enters only through a serialized data object passed to DeserializeToolboxItem.
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// As it is not required, this means don't worry about having 
        /// custom items being put to the clipboard.
        /// </summary>
        public ToolboxItem GetSelectedToolboxItem(IDesignerHost host)
        {
            // This throws instead of returning null, so a caller cannot treat "no selection" as a
            // null result.
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public ToolboxItem GetSelectedToolboxItem()
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public ToolboxItemCollection GetToolboxItems(string category, IDesignerHost host)
        {
            // None of the GetToolboxItems overloads can list items, because the service keeps no
            // item collection.
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public ToolboxItemCollection GetToolboxItems(string category)
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public ToolboxItemCollection GetToolboxItems(IDesignerHost host)
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public ToolboxItemCollection GetToolboxItems()
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public bool IsToolboxItem(object serializedObject, IDesignerHost host)
        {
            // IsToolboxItem throws even though IsSupported answers true for the same object, so
            // callers must use IsSupported.
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public bool IsToolboxItem(object serializedObject)
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public void RemoveCreator(string format, IDesignerHost host)
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public void RemoveCreator(string format)
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public void RemoveToolboxItem(ToolboxItem toolboxItem, string category)
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }

        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public void RemoveToolboxItem(ToolboxItem toolboxItem)
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }
        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// </summary>
        public void SelectedToolboxItemUsed()
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }
        /// <summary>
        /// This method is not implemented as it is not used by WinFormsAdapter.
        /// If using MouseEventHandeler code like this every class needs an instance of the service.
        /// Basically if an item is being put into the design surface using the "click on item, click on destination", we
        /// use this method to set the last item clicked on so that if the user clicks on the design surface
        /// the environment/service can determine the correct toolboxitem.
        /// </summary>
        public void SetSelectedToolboxItem(ToolboxItem toolboxItem)
        {
            throw new NotImplementedException(LocalizedStrings.GetString("MethodNotImplemented"));
        }



        #endregion

        #endregion

        #region IToolboxService Members


        /// <summary>
        /// Refresh is a no-op because there is no stored item list to reload.
        /// </summary>
        void IToolboxService.Refresh()
        {
        }

        #endregion
    }
}
