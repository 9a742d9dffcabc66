/*
 * Hosts a workflow in the Windows Workflow designer. Initialize registers the menu, type, toolbox,
 * property-value, name-creation and serialization services on the loader host. PerformLoad then
 * builds the root activity, either by reading MarkupFileName through FilerUtil or by constructing
 * NewWorkflowType, and registers it and every nested activity in the designer container.
 * PerformFlush, reached through Flush, writes the designer's root activity back to markupFileName.
 * The public properties must be set before the designer loads; loading a new workflow also sets
 * markupFileName, so a later flush writes to that derived name.
 */
namespace Autodesk.Gis.Map.Workflow.Designer
{
    #region Imports

    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.ComponentModel.Design.Serialization;
    using System.Drawing.Design;
    using System.IO;
    using System.Reflection;
    using System.Windows.Forms;
    using System.Workflow.ComponentModel;
    using System.Workflow.ComponentModel.Compiler;
    using System.Workflow.ComponentModel.Design;
    using Autodesk.Gis.Plugins;

    #endregion

    /// <summary>
    /// WorkflowLoader class derived from WorkflowDesignerLoader.
    /// </summary>
    /// 
    internal class MapWorkflowLoader : WorkflowDesignerLoader
    {
        #region Members and Properties

        /// <summary>
        /// Built on the first read of TypeProvider and reused by every later read.
        /// </summary>
        private TypeProvider typeProvider;
        private DesignerSerializationService designerSerializationService;
        private NameCreationService nameCreationService;

        private Type newWorkflowType;
        private string newWorkflowName;
        private string markupFileName;
        private bool _applyToOriginalFile = false; //When it is false(default value), SaveAs file path should set to MarkupFileName
        private MapWorkflowDesigner mapDesigner;
        private PropertyGrid propertyGrid;

        /// <summary>
        /// Gets a single instance of TypeProvider
        /// </summary>
        internal TypeProvider TypeProvider
        {
            get
            {
                if (this.typeProvider == null)
                {
                    // TypeProvider service required by the Properties ComboBox.
                    this.typeProvider = new TypeProvider(new ServiceContainer());

                    // add the designer assembly, and the workflow assembly where the type we are hosting resides.
                    string location = Path.GetDirectoryName(this.GetType().Assembly.Location);
                    // The designer's own assembly is always added. The plugin assemblies follow,
                    // taken from a Plugins\Workflow\Activities folder beside it, as PluginManager
                    // returns them for the Activity base type.
                    this.typeProvider.AddAssembly(this.GetType().Assembly);
                    
                    Assembly[] assemblies = PluginManager.GetAssemblies(location + @"\Plugins\Workflow\Activities", PluginCriteria.Public, typeof(System.Workflow.ComponentModel.Activity));
                    foreach (Assembly activityAssembly in assemblies)
                    {
                        this.typeProvider.AddAssembly(activityAssembly);
                    }
                }

                return this.typeProvider;
            }
        }

        public Type NewWorkflowType
        {
            get
            {
                return newWorkflowType;
            }
            set
            {
                newWorkflowType = value;
            }
        }

        public string NewWorkflowName
        {
            get
            {
                return newWorkflowName;
            }
            set
            {
                newWorkflowName = value;
            }
        }

        public string MarkupFileName
        {
            get
            {
                return markupFileName;
            }
            set
            {
                markupFileName = value;
            }
        }

        public bool ApplyToOriginalFile
        {
            get
            {
                return _applyToOriginalFile;
            }
            set
            {
                _applyToOriginalFile = value;
            }
        }

        /// <summary>
        /// Passed through to FilerUtil.SerializeToMarkup on every flush.
        /// </summary>
        public bool SaveAsMavericksVersion
        {
            get;
            set;
        }

        public MapWorkflowDesigner MapDesigner
        {
            get
            {
                return mapDesigner;
            }
            set
            {
                mapDesigner = value;
            }
        }

        public PropertyGrid PropertyGrid
        {
            get
            {
                return propertyGrid;
            }
            set
            {
                propertyGrid = value;
            }
        }

        /// <summary>
        /// The loader reports the markup path as its file name, including the path derived for a
        /// new workflow.
        /// </summary>
        public override string FileName
        {
            get
            {
                return markupFileName;
            }
        }

        #endregion

        #region XOML Deserialize and Serialize And Remove The Component

        /// <summary>
        /// Returns null; PerformLoad reads the markup through FilerUtil rather than through a
        /// reader from here.
        /// </summary>
        public override TextReader GetFileReader(string filePath)
        {
            return null;
        }

        /// <summary>
        /// Returns null; PerformFlush writes the markup through FilerUtil instead.
        /// </summary>
        public override TextWriter GetFileWriter(string filePath)
        {
            return null;
        }

        protected override void Initialize()
        {
            base.Initialize();
            IDesignerLoaderHost host = this.LoaderHost;

            if (host != null)
            {
                IServiceContainer serviceContainer = host.GetService(typeof(ServiceContainer)) as IServiceContainer;
                host.AddService(typeof(IMenuCommandService), new WorkflowMenuService(host, propertyGrid));
                // Passing true promotes the type provider, so parent service containers can see it
                // as well as this host.
                host.AddService(typeof(ITypeProvider), this.TypeProvider,true);
                // The toolbox service is a shared instance from GetInstance rather than one per
                // loader.
                host.AddService(typeof(IToolboxService), Autodesk.Gis.Map.Workflow.Services.ActivityToolboxService.GetInstance());
                host.AddService(typeof(IPropertyValueUIService), new WorkflowPropertyValueService());

                nameCreationService = new NameCreationService();
                host.AddService(typeof(INameCreationService), this.nameCreationService);

                // The serialization service is built on whatever ServiceContainer the host returns
                // for that type.
                designerSerializationService = new DesignerSerializationService(serviceContainer);
                host.AddService(typeof(IDesignerSerializationService), designerSerializationService);
            }
        }

        protected override void PerformLoad(IDesignerSerializationManager serializationManager)
        {
            base.PerformLoad(serializationManager);

            Activity rootActivity = null;

            // first try to load the activity from the xoml markup file specified, this applies to the persisted workflows
            if (!string.IsNullOrEmpty(MarkupFileName))
            {
                // A markup path takes precedence over NewWorkflowType; ApplyToOriginalFile is
                // handed to the deserializer along with the path.
                rootActivity = Autodesk.Gis.Map.Workflow.Services.FilerUtil.DeserializeFromMarkup(MarkupFileName, ApplyToOriginalFile);
            }
            else if (this.NewWorkflowType != null)
            {
                // this is a new workflow
                rootActivity = this.CreateNewWorkflow(NewWorkflowType, NewWorkflowName);
            }

            // If neither source yields an activity, the designer is left empty and is not
            // activated.
            if (rootActivity != null)
            {
                IDesignerHost designer = (IDesignerHost)this.GetService(typeof(IDesignerHost));
                AddWorkflowToDesigner(designer, rootActivity);
                designer.Activate();
            }
        }

        /// <summary>
        /// Needs a public parameterless constructor; without one it returns null and nothing is
        /// loaded. The file name comes from the NewWorkflowName property, not the parameter, which
        /// gives the same value when called from PerformLoad. For a name of Workflow1, the markup
        /// file becomes Workflow1.xoml.
        /// </summary>
        private Activity CreateNewWorkflow(Type workflowType, string workflowName)
        {
            Activity workflow = null;
            ConstructorInfo ctor = workflowType.GetConstructor(Type.EmptyTypes);
            if (ctor != null)
            {
                workflow = ctor.Invoke(new object[] { }) as Activity;
                workflow.Name = workflowName;
                markupFileName = NewWorkflowName + ".xoml";
            }
            return workflow;
        }

        /// <summary>
        /// Registers the root under its QualifiedName and swaps in a MapTypeDescriptorFilterService
        /// that wraps whatever filter service was registered before, or null if there was none. It
        /// then registers every nested activity.
        /// </summary>
        private static void AddWorkflowToDesigner(IDesignerHost designer, Activity workflow)
        {
            designer.Container.Add(workflow, workflow.QualifiedName);

            ITypeDescriptorFilterService typeDescriptorFilterService = designer.GetService(typeof(ITypeDescriptorFilterService)) as ITypeDescriptorFilterService;
            if (typeDescriptorFilterService != null)
            {
                // The old service is removed first so that the replacement can be added under the
                // same type.
                designer.RemoveService(typeof(ITypeDescriptorFilterService));
            }
           
            designer.AddService(typeof(ITypeDescriptorFilterService), new Autodesk.Gis.Map.Workflow.Services.MapTypeDescriptorFilterService(typeDescriptorFilterService));

            //Need add children activities into designer's container. Otherwise, when they are selected, they will be shown up as null(except root) in Properties Grid
            if (workflow is System.Workflow.ComponentModel.CompositeActivity)
            {
                List<Activity> children = new List<Activity>();
                GetChildActivities(workflow as CompositeActivity, children);
                foreach (Activity childActivity in children)
                {
                    designer.Container.Add(childActivity, childActivity.QualifiedName);
                }
            }
        }

        /// <summary>
        /// Looks the name up under the designer's current root activity.
        /// </summary>
        public Activity GetActivity(string activityName)
        {
            IDesignerHost designer = (IDesignerHost)this.GetService(typeof(IDesignerHost));
            Activity rootActivity = designer.RootComponent as Activity;
            return rootActivity.GetActivityByName(activityName);
        }

        /// <summary>
        /// Collects descendants depth-first in pre-order: for a root holding A, a composite P
        /// containing B and C, then D, the list becomes A, P, B, C, D.
        /// </summary>
        private static void GetChildActivities(CompositeActivity composite, List<Activity> children)
        {
            foreach (Activity activity in composite.Activities)
            {
                children.Add(activity);
                if (activity is CompositeActivity)
                {
                    GetChildActivities(activity as CompositeActivity, children);
                }
            }
        }

        /// <summary>
        /// Destroys the root first and then each descendant collected by GetChildActivities; a null
        /// workflow does nothing.
        /// </summary>
        public void RemoveFromDesigner(IDesignerHost designer, Activity workflow)
        {
            if (workflow != null)
            {
                designer.DestroyComponent(workflow);
                //Children Activities will not be removed from designer's container in designer.DestroyComponent method.
                if (workflow is CompositeActivity)
                {
                    List<Activity> children = new List<Activity>();
                    GetChildActivities(workflow as CompositeActivity, children);
                    foreach (Activity childActivity in children)
                    {
                        designer.DestroyComponent(childActivity);
                    }
                }
            }
        }

        public override void Flush()
        {
            // Flushing always ends in PerformFlush, here with no serialization manager, which that
            // method only passes on to its base.
            this.PerformFlush(null);
        }

        protected override void PerformFlush(IDesignerSerializationManager serializationManager)
        {
            base.PerformFlush(serializationManager);
            IDesignerHost designer = (IDesignerHost)this.GetService(typeof(IDesignerHost));
            Activity rootActivity = designer.RootComponent as Activity;

            // Only a root that is an Activity is saved; with no such root, nothing is written.
            if (rootActivity != null)
            {
                Autodesk.Gis.Map.Workflow.Services.FilerUtil.SerializeToMarkup(rootActivity, this.markupFileName, ApplyToOriginalFile, SaveAsMavericksVersion);
            }
        }

        #endregion
    }
}
