using System;
using System.ComponentModel;
using System.Text;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Design;
using System.Runtime.Serialization;
using Microsoft.Win32;
using System.Workflow.Runtime;
using System.Drawing;
using System.Drawing.Design;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.HostService;
using axAcMapBufferMgd = Autodesk.AutoCAD.Interop;
using acMapBuffer = Autodesk.Gis.Map.Buffer;
using acMapUI = Autodesk.Gis.Map.UI;
using System.Windows.Media;
using DependencyProperty = System.Workflow.ComponentModel.DependencyProperty;
using MessageBox = System.Windows.Forms.MessageBox;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    #region InvokeWorkflowToolboxItem
    /// <summary>
    /// ToolboxItem for INvokeWorkflow items, which adds Display Name "Invoke Another Workflow" to the InvokeWorkflow
    /// </summary>
    public class InvokeWorkflowToolboxItem : ActivityToolboxItem
    {
        /// <summary>
        /// Constructor for the given activity type.
        /// </summary>
        /// <param name="type"></param>
        public InvokeWorkflowToolboxItem(Type type)
            : base(type)
        {
            this.DisplayName = LocalizedStrings.GetString("InvokeAnotherWorkflow");
        }
        /// <summary>
        /// Use System.Runtime.Serialization.SerializationInfo and StreamingContext
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public InvokeWorkflowToolboxItem(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
    #endregion

    #region InvokeWorkflowPreviewEditor
    /// <summary>
    /// This editor previews the specified workflow in a window owned by the active window.
    /// </summary>
    public class InvokeWorkflowPreviewEditor : UITypeEditor
    {
        private Window parentWindow;

        /// <summary>
        /// The Window of the editor.
        /// </summary>
        internal Window Window
        {
            get
            {
                // The window is created lazily and dropped on Closed, because a closed WPF window
                // cannot be shown again.
                if (parentWindow == null)
                {
                    parentWindow = new Window();
                    parentWindow.ShowInTaskbar = false;
                    parentWindow.Width = 500;
                    parentWindow.Height = 600;
                    parentWindow.ResizeMode = ResizeMode.NoResize;
                    parentWindow.WindowStartupLocation = WindowStartupLocation.CenterScreen;
                    parentWindow.Closed += new EventHandler(parentWindow_Closed);
                }

                return parentWindow;
            }
        }

        private void parentWindow_Closed(object sender, EventArgs e)
        {
            parentWindow = null;
        }

        /// <summary>
        /// Returns the edit style.
        /// </summary>
        /// <param name="context">
        /// An System.ComponentModel.ITypeDescriptorContextthat can be used to gain additional context information.
        /// </param>
        /// <returns>The style of the editor.</returns>
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        /// <summary>
        /// Edits the specified object's value using the editor style indicated by the System.Drawing.Design.UITypeEditor.GetEditStyle method.
        /// </summary>
        /// <param name="context">
        /// An System.ComponentModel.ITypeDescriptorContext that can be used to gain additional context information.
        /// </param>
        /// <param name="provider">
        /// An System.IServiceProvider that this editor can use to obtain services.
        /// </param>
        /// <param name="value">The object to edit.</param>
        /// <returns>The new value of the object. If the value has not changed, this should return the same object it was passed.</returns>
        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            if (value == null)
            {
                MessageBox.Show(LocalizedStrings.GetString("WorkflowNotSpecified"));
                return value;
            }

            // While a preview window is open, further edit requests leave the value unchanged and
            // open no second preview.
            if (parentWindow != null) return value;
            // A value that is not a string gives a null file name, which is still passed on to the
            // preview.
            string file = value as string;
            this.Window.Title = file;
            Window.Icon = ToolUtils.Icons.MapWpfIcon;

            //we need to set the parentHandle here in case if there is 
            //a custom activity has a file dlog open behavior
            Services.ActivityHelper.SetOwner(provider, this.Window);

            WorkflowHostService.GetInstance().PreviewWorkflow(this.Window, file);

            return value;
        }
    }
    #endregion

    #region ObjectToStringAdaptorToolboxItem
#if OBJECTTOSTRINGADAPTORTOOLBOXITEM_SECOND_COPY // built from ObjectToStringAdaptorToolboxItem.cs (README)

    /// <summary>
    /// The ObjectToStringAdaptor toolbox item for adding Display Name
    /// </summary>
    public class ObjectToStringAdaptorToolboxItem : ActivityToolboxItem
    {
        /// <summary>
        /// Default constructor 
        /// </summary>
        /// <param name="type"></param>
        public ObjectToStringAdaptorToolboxItem(Type type)
            : base(type)
        {
            this.DisplayName = LocalizedStrings.GetString("ObjectConvertString");
        }
        /// <summary>
        /// Use the System.Runtime.Serialization.SerializationInfo and System.Runtime.Serialization.StreamingContext
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public ObjectToStringAdaptorToolboxItem(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }

#endif
    #endregion

    #region ObjectToStringAdaptor

    [VisibleActivity(true)]
    [Description("Helps convert an Object property value to a String value")]
    [ToolboxCategory(typeof(UtilityCategory))]
    [ToolboxItem(typeof(ObjectToStringAdaptorToolboxItem))]
    public class ObjectToStringAdaptor : MapSequence
    {       
        #region Contructors

        /// <summary>
        /// Initializes a new instance of the ObjectToStringAdaptor class.
        /// </summary>
        public ObjectToStringAdaptor()
            : base()
        {
            InitializeComponent();
            this.DisplayName = LocalizedStrings.GetString("ConvertObjectToString");
        }
        #endregion

        #region Designer generated code

        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.Name = "ObjectToStringAdaptor";
        }

        #endregion

        #region Dependencies Properties

        /// <summary>
        /// The dependency property ObjectProperty.
        /// </summary>
        public static DependencyProperty ObjectProperty =
                DependencyProperty.Register("Object", typeof(object), typeof(ObjectToStringAdaptor));

        /// <summary>
        /// Gets or sets the ObjectProperty Property which takes a object value.
        /// </summary>
        [Browsable(false)]
        [MapWorkflowDisplayName("InputObject")]
        [MapWorkflowDescription("InputObject")]
        [MapCategory("Required Input Parameters")]
        [BindEditorProperty(false, false, true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public object Object
        {
            get
            {
                return base.GetValue(ObjectProperty);
            }
            set
            {
                base.SetValue(ObjectProperty, value);
            }
        }

        /// <summary>
        /// The dependency property StringObjectProperty.
        /// </summary>
        public static DependencyProperty StringObjectProperty =
                DependencyProperty.Register("StringObject", typeof(string), typeof(ObjectToStringAdaptor));

        /// <summary>
        /// Gets or sets the StringObjectProperty Property which takes a string value.
        /// </summary>
        [Browsable(false)]
        [MapWorkflowDisplayName("OutputString")]
        [MapWorkflowDescription("OutputString")]
        [MapCategory("OutputParameters")]
        [BindingRules(typeof(string), "Any Category")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string StringObject
        {
            get
            {
                return ((string)(base.GetValue(StringObjectProperty)));
            }
            set
            {
                base.SetValue(StringObjectProperty, value);
            }
        }
        #endregion

        #region SubActivity
        /// <summary>
        /// SubExecute Function
        /// </summary>
        /// <param name="executionContext"></param>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            base.SubExecute(executionContext);            
            // A null Object gives a null string.
            this.StringObject = this.Object == null ? null : this.Object.ToString();
        }
        #endregion
    }
    #endregion
}
