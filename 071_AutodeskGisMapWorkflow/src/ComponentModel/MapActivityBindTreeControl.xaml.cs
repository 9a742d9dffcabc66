/*
 * Builds a WPF tree of values that one workflow activity property can be bound to. The tree has
 * two parts: the root activity's own accepted properties at the top level, and a "previous
 * actions" group listing each activity that comes before the selected activity, each with its
 * accepted properties. isAcceptedProperty filters properties by category, by the Bindable flag,
 * and by either binding rules or type compatibility. Collections are expanded into child items.
 * Every item's Tag holds a TreeViewItemTagData with its value and a bindable flag. When a bindable
 * item is picked, NodeSelected stores its value in PropertyValue and plays a short animation. When
 * the animation completes, the control raises Selected and closes the host if it is a
 * MapActivityBindUIEditor.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections.Generic;
using System.Reflection;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Animation;
using System.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;

using Autodesk.Gis.Map.Workflow.Services.Resources;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// Interaction logic for MapActivityBindTreeControl.xaml
    /// </summary>
    internal partial class MapActivityBindTreeControl : UserControl
    {
        TreeViewItem selectedItem;
        Activity selectedActivity;
        /// <summary>
        /// Type of the property being bound. It is used for type matching in isAcceptedProperty and
        /// for filtering the elements of enumerable values.
        /// </summary>
        Type propertyType;
        /// <summary>
        /// Binding rules of the target property, set only by the PropertyInfo overload of
        /// Initialize. When this array is non-empty, isAcceptedProperty uses these rules instead of
        /// type matching.
        /// </summary>
        BindingRulesAttribute[] bindingRuleAtts;
        /// <summary>
        /// Data of the last bindable item the user chose, taken from its TreeViewItemTagData.
        /// </summary>
        object propertyValue;
        /// <summary>
        /// Set at the end of Initialize. animate_Completed raises Selected only when this is
        /// non-null.
        /// </summary>
        object host;
        /// <summary>
        /// A fresh handle is created on each accepted selection, after the previous one is closed.
        /// animate_Completed resets it.
        /// </summary>
        AutoResetEvent waitHandle;
        /// <summary>
        /// True while Initialize builds the tree, so that NodeSelected ignores selection changes
        /// caused by building.
        /// </summary>
        bool inLoad;

        // To mark the current property and activity selected in the Activity Bind pane

        internal object PropertyValue
        {
            get { return propertyValue; }
            set { propertyValue = value; }
        }

        internal Type PropertyType
        {
            get { return propertyType; }
            set { propertyType = value; }
        }

        private bool _expandEnumerables = true;

        internal bool ExpandEnumerables
        {
            get { return _expandEnumerables; }
            set { _expandEnumerables = value; }
        }

        string currentProperty;
        string currentActivityName;

        public string CurrentProperty { get => currentProperty; set => currentProperty = value; }
        public string CurrentActivityName { get => currentActivityName; set => currentActivityName = value; }

        public MapActivityBindTreeControl()
        {
            InitializeComponent();
            // Scrolling is deferred to Loaded because measuring and BringIntoView need the control
            // to be in a live visual tree.
            Loaded += new RoutedEventHandler(MapActivityBindTreeControl_Loaded);
            
        }

        /// <summary>
        /// When set, the Loaded handler scrolls this item and its children into view.
        /// </summary>
        TreeViewItem initialItem = null;

        void MapActivityBindTreeControl_Loaded(object sender, RoutedEventArgs e)
        {
            if(initialItem!=null)
            {
                MakeTreeViewItemVisible(initialItem);
            }
        }

        /// <summary>
        /// Reads BindingRulesAttribute from the target property, including inherited ones, before
        /// building. This makes rule-based filtering apply to this overload. The Type overload does
        /// not touch bindingRuleAtts.
        /// </summary>
        public void Initialize(Activity selectedActivity, PropertyInfo propInfo, object hostControl)
        {
            this.bindingRuleAtts = propInfo.GetCustomAttributes(typeof(BindingRulesAttribute), true) as BindingRulesAttribute[];
            Initialize(selectedActivity, propInfo.PropertyType, hostControl);
        }

        /// <summary>
        /// Stores the activity and the type first, because the tree builders read propertyType. It
        /// then adds the root's own properties, and finally the "previous actions" group, but only
        /// if that group gained children.
        /// </summary>
        public void Initialize(Activity selectedActivity, Type propertyType, object hostControl)
        {
            this.selectedActivity = selectedActivity;
            this.propertyType = propertyType;

            // All candidates come from the workflow root, whatever depth selectedActivity sits at.
            Activity rootActivity = ActivityHelper.GetRootActivity(selectedActivity);
          
            try
            {
                //flag cleared in finally clause 
                inLoad = true;

                // The root activity's accepted properties go straight under activityTree,
                // expanded, ahead of the group node.
                BuildExistingDataList(rootActivity);
                TreeViewItem rootItem = new TreeViewItem();
                // Fills rootItem with one node for each activity that precedes selectedActivity in
                // a depth-first walk.
                BuildBindableDataList(rootItem, rootActivity, selectedActivity);
                // An empty group is dropped, so the header appears only when some earlier activity
                // exposes an accepted property.
                if (rootItem.Items.Count > 0)
                {
                    DockPanel dpHeader = new DockPanel();
                    Image rootImg = ImageResourceHelper.GetWPFImage(System.Reflection.Assembly.GetAssembly(this.GetType()), "Autodesk.Gis.Map.Workflow.Services.Resources.results_of_previous_activity.ico");
                    dpHeader.Children.Add(rootImg);
                    TextBlock rootTb = new TextBlock();
                    rootTb.Margin = new Thickness(5, 0, 0, 0);
                    rootTb.Text = LocalizedStrings.GetString("PreviousActions");
                    dpHeader.Children.Add(rootTb);

                    rootItem.Header = dpHeader;
                    // Null data and not bindable, so NodeSelected deselects the header if the user
                    // clicks it.
                    rootItem.Tag = new TreeViewItemTagData(null, false);
                    rootItem.IsExpanded = true;
                    activityTree.Items.Add(rootItem);

                    
                    rootItem.Expanded += new RoutedEventHandler(OnTreeViewItem_Expanded);
                }

                // Assigned after the tree is built. Until then, a finished selection animation
                // raises nothing.
                this.host = hostControl;
            }
            finally
            {
                inLoad = false;
            }
        }

        /// <summary>
        /// The sender is the item the handler was attached to, so each expanded node scrolls its
        /// own children into view.
        /// </summary>
        private void OnTreeViewItem_Expanded(object sender, RoutedEventArgs e)
        {
            
            TreeViewItem parent = sender as TreeViewItem;
            if (parent != null)
            {
            MakeTreeViewItemVisible(parent);
            }
        }

  
        /// <summary>
        /// Adds a top-level, expanded item for each accepted property of the root activity itself.
        /// Properties whose item comes back null (a collection with no matching elements) are
        /// skipped.
        /// </summary>
        void BuildExistingDataList(Activity rootActivity)
        {
            string rootName = rootActivity.Name;
            WorkflowOptionsManager man = WorkflowOptionsManager.Instance;
            IWorkflowOptions opts = man.Options;
            Type workflowType = opts.WorkflowType;

            foreach (PropertyInfo pi in rootActivity.GetType().GetProperties())
            {
                if (isAcceptedProperty(pi, rootActivity))
                {
                    TreeViewItem item = buildPropertyTreeViewItem(pi, rootActivity);
                    if (item != null)
                    {
                        item.IsExpanded = true;
                        activityTree.Items.Add(item);
                    }
                }
            }
        }

        /// <summary>
        /// Walks the activity tree depth-first in EnabledActivities order and adds a node to tvItem
        /// for each visited activity that has accepted properties. All nodes go into the same
        /// tvItem, so nesting is flattened. It returns false as soon as the seed is met, which
        /// unwinds every caller's loop. Example: workflow W has children A, B (seed) and C. A is
        /// listed and returns true, then B matches the seed and the walk stops, so only A appears.
        /// </summary>
        bool BuildBindableDataList(TreeViewItem tvItem, Activity rootActivity, Activity seedActivity)
        {
            string rootName = rootActivity.Name;
            WorkflowOptionsManager man = WorkflowOptionsManager.Instance;
            IWorkflowOptions opts = man.Options;
            Type workflowType = opts.WorkflowType;

            //not need to recursively call, final add in the current activity
            if (rootActivity.GetType() == workflowType)
            {
                // For the workflow-type root, only its children are listed, and no node is made
                // for the root itself.
                bool cont = true;
                CompositeActivity cRootActivity = rootActivity as CompositeActivity;
                if (cRootActivity != null && cRootActivity.EnabledActivities.Count > 0)
                {
                    foreach (Activity child in cRootActivity.EnabledActivities)
                    {
                        //also need to check if it is seed activity, since it is top down, no need for it
                        // such kind of activities should not be referenced.
                        if (child == seedActivity)
                        {
                            return false;
                        }
                        cont = BuildBindableDataList(tvItem, child, seedActivity);
                        if (!cont)
                        {
                            return false;
                        }
                    }

                    //this is to say, the custom activity is before the current in the chain, we probably already built the chain also.
                    return false;
                }
            }
            else
            {

                string dispName = rootName;
                // For MapSequence activities a non-empty DisplayName replaces Name as the label.
                // EvaluateOutputParameters runs before their property values are read below.
                MapSequence cdpa = rootActivity as MapSequence;
                if (cdpa != null)
                {
                    if (!string.IsNullOrEmpty(cdpa.DisplayName))
                    {
                        dispName = cdpa.DisplayName;
                    }
                    cdpa.EvaluateOutputParameters();
                }

                TreeViewItem item = new TreeViewItem();

                DockPanel dp = new DockPanel();
                Image image = null;
                // Three activity types, matched by full type name, get fixed embedded icons. Any
                // other type uses the lookup by type.
                switch (rootActivity.GetType().ToString())
                {
                    case "Autodesk.Gis.Map.Workflow.Activities.AddGisLayer":
                        image = ImageResourceHelper.GetWPFImage(System.Reflection.Assembly.GetAssembly(this.GetType()), "Autodesk.Gis.Map.Workflow.Services.Resources.add_a_feature_source_layer_14x14.png");
                        break;
                    case "Autodesk.Gis.Map.Workflow.Activities.ConnectToFdoDataStore":
                        image = ImageResourceHelper.GetWPFImage(System.Reflection.Assembly.GetAssembly(this.GetType()), "Autodesk.Gis.Map.Workflow.Services.Resources.connect_to_feature_source_database_14x14.png");
                        break;
                    case "Autodesk.Gis.Map.Workflow.Activities.DescribeFeatureClasses":
                        image = ImageResourceHelper.GetWPFImage(System.Reflection.Assembly.GetAssembly(this.GetType()), "Autodesk.Gis.Map.Workflow.Services.Resources.provide_a_list_of_feature_classes_14x14.png");
                        break;
                    default:
                        image = ImageResourceHelper.GetWPFImage(rootActivity.GetType());
                        break;
                }

                dp.Children.Add(image);
                TextBlock tb = new TextBlock();
                tb.Margin = new Thickness(5, 0, 0, 0);
                tb.Text = dispName;
                dp.Children.Add(tb);

                item.Header = dp;
                // Activity nodes carry the activity but are not bindable, so only property leaves
                // can be chosen.
                item.Tag = new TreeViewItemTagData(rootActivity, false);

                foreach (PropertyInfo pi in rootActivity.GetType().GetProperties())
                {
                    if (isAcceptedProperty(pi, rootActivity))
                    {
                        TreeViewItem tmp_item = buildPropertyTreeViewItem(pi, rootActivity);
                        if (tmp_item != null)
                        {
                            item.Items.Add(tmp_item);
                        }
                    }
                }
                // The activity node is added only when at least one property produced an item. Its
                // children are still visited either way.
                if (item.Items.Count > 0)
                {
           
                    tvItem.Items.Add(item);
                    item.Expanded += new RoutedEventHandler(OnTreeViewItem_Expanded);

                }
            }

            // Stays true for a leaf, or for a composite whose subtree lacks the seed, so the
            // caller keeps walking siblings.
            bool continueVisit = true;

            CompositeActivity cRootActivity1 = rootActivity as CompositeActivity;
            if (cRootActivity1 != null && cRootActivity1.EnabledActivities.Count > 0)
            {
                foreach (Activity child in cRootActivity1.EnabledActivities)
                {
                    //also need to check if it is seed activity, since it is top down, no need for it
                    // such kind of activities should not be referenced.
                    if (child == seedActivity)
                    {
                        // Reaching the seed inside a nested composite ends the walk at every level
                        // above it.
                        return false;
                    }
                    continueVisit = BuildBindableDataList(tvItem, child, seedActivity);
                    if (!continueVisit)
                    {
                        break;
                    }
                }
            }
            return continueVisit;
        }

        /// <summary>
        /// Builds one property item. Its label is the property name, replaced by DisplayName, then
        /// by MapWorkflowOutputDisplayName (the later one wins), and then the first '_' is removed.
        /// Example: "_Connection" becomes "Connection", and "A_B_C" becomes "AB_C". Depending on
        /// propertyType, it returns a bindable leaf, a non-bindable group of matching elements, or
        /// null when such a group would be empty.
        /// </summary>
        private TreeViewItem buildPropertyTreeViewItem(PropertyInfo propInfo, Activity activity)
        {
            object pValue;
            MapSequence seq = activity as MapSequence;
            if (seq != null)
            {
                // MapSequence values come from its own store by property name. Other activities
                // yield an ActivityBind naming the activity and property, and that bind is what a
                // selection hands back.
                pValue = seq.GetPropertyValue(propInfo.Name);
            }
            else
            {
                pValue = new ActivityBind(activity.Name, propInfo.Name);
            }

            DockPanel dp = new DockPanel();
            string imgFile = null;
            // Agreed upon property names for design view use
            if (propInfo.Name.Equals("Layers"))
            {
                imgFile = "Autodesk.Gis.Map.Workflow.Services.Resources.draw_order_16x16.png";
            }
            else if (propInfo.Name.Equals("TopLayer"))
            {
                imgFile = "Autodesk.Gis.Map.Workflow.Services.Resources.layer_16x16.png";
            }
            else
            {
                imgFile = "Autodesk.Gis.Map.Workflow.Services.Resources.data_source_14x14.png";
            }
            
            System.Windows.Controls.Image image = ImageResourceHelper.GetWPFImage(System.Reflection.Assembly.GetAssembly(this.GetType()), imgFile);

            dp.Children.Add(image);
            TextBlock tb = new TextBlock();
            tb.Margin = new Thickness(5, 0, 0, 0);
            tb.Text = propInfo.Name;
            DisplayNameAttribute dpAtt = ReflectionUtils.GetAttribute<DisplayNameAttribute>(propInfo);
            if (dpAtt != null && !string.IsNullOrEmpty(dpAtt.DisplayName))
            {
                tb.Text = dpAtt.DisplayName;
            }
            // General output parameters does not provide display name so far
            MapWorkflowOutputDisplayNameAttribute woAtt = ReflectionUtils.GetAttribute<MapWorkflowOutputDisplayNameAttribute>(propInfo);
            if (woAtt != null && !string.IsNullOrEmpty(woAtt.DisplayName))
            {
                tb.Text = woAtt.DisplayName;
            }
            // This is to mimic what the normal designer does in BuildPropertyWindowTree method in DefaultMapActivityDesigner.cs
            // Remove the first '_' for General output parameters
            int index = tb.Text.IndexOf('_');
            if (index != -1)
            {
                tb.Text = tb.Text.Remove(index, 1);
            }
            DescriptionAttribute descAtt = ReflectionUtils.GetAttribute<DescriptionAttribute>(propInfo);
            if (descAtt != null && !string.IsNullOrEmpty(descAtt.Description))
            {
                tb.ToolTip = descAtt.Description;
            }
            dp.Children.Add(tb);

            TreeViewItem item = new TreeViewItem();
            item.Header = dp;

            // The live value, read by reflection, is used only to enumerate elements. pValue
            // remains the value stored in the tag.
            IEnumerable enumerable = propInfo.GetValue(activity, null) as IEnumerable;

           

            // Strings are enumerable, but should not be thought of as enumable in this case.  
            if (enumerable != null && !typeof(string).IsAssignableFrom(propInfo.PropertyType))
            {
                // If the target type is itself a non-string collection, the whole source
                // collection is offered as one bindable item, without children.
                if (typeof(System.Collections.IEnumerable).IsAssignableFrom(propertyType) &&
                    !typeof(string).IsAssignableFrom(propertyType))
                {
                    item.Tag = new TreeViewItemTagData(pValue, true);
                }
                else
                {
                    // Otherwise only the elements whose type equals propertyType, or derives from
                    // it, become children. IsSubclassOf is false for interfaces, so
                    // interface-typed targets match only exact types. Each branch below picks how
                    // element labels are made.
                    string newDisplayName = string.Empty;

                    //this is a tricky part, for MapSequence which stores the property value in the seq directly.
                    // other activities store property in dependancy property ideally.
                    // so we have to get value in a differnt way. unless we change all activities to DependencyProperty based.
                    if (seq != null)
                    {
                        foreach (object ativeElm in enumerable)
                        {
                            if (ativeElm.GetType() == propertyType || ativeElm.GetType().IsSubclassOf(propertyType))
                            {
                                //it's for fdo data type represnetation.
                                // only from datastore.
                                newDisplayName = seq.GetPropertyDisplayName(ativeElm);

                                addTreeViewItem(newDisplayName, propInfo.Name, item, ativeElm, true);
                            }
                        }
                    }
                    else if (activity.Parent == null && propInfo.Name == "Connections")
                    {
                        foreach (object ativeElm in enumerable)
                        {
                            if (ativeElm.GetType() == propertyType || ativeElm.GetType().IsSubclassOf(propertyType))
                            {
                                newDisplayName = ativeElm.ToString();

                                string connectName;
                                // Elements whose string form GetFeatureSource cannot parse are
                                // left out.
                                if (ReflectionUtils.GetFeatureSource(newDisplayName, out connectName))
                                {
                                    addTreeViewItem(connectName, propInfo.Name, item, ativeElm, true);
                                }
                            }
                        }
                    }
                    else if (activity.Parent == null && propInfo.Name == "FeatureClasses")
                    {
                        foreach (object ativeElm in enumerable)
                        {
                            if (ativeElm.GetType() == propertyType || ativeElm.GetType().IsSubclassOf(propertyType))
                            {
                                string connectName = string.Empty;
                                string schemaName = string.Empty;
                                string featClassName = string.Empty;
                                // Builds connection, then schema, then class levels. The first two
                                // levels are not bindable and hold plain names. Because
                                // addTreeViewItem reuses nodes with the same label, two classes
                                // with the same connection and schema share those two parent
                                // nodes.
                                if (ReflectionUtils.GetFeatureClass(ativeElm.ToString(), out connectName, out schemaName, out featClassName))
                                {
                                    TreeViewItem con = addTreeViewItem(connectName, propInfo.Name, item, connectName, false);
                                    TreeViewItem schem = addTreeViewItem(schemaName, propInfo.Name, con, schemaName, false);
                                    addTreeViewItem(featClassName, propInfo.Name, schem, ativeElm, true);
                                }
                            }
                        }
                    }
                    else
                    {
                        foreach (object ativeElm in enumerable)
                        {
                            if (ativeElm.GetType() == propertyType || ativeElm.GetType().IsSubclassOf(propertyType))
                            {
                                newDisplayName = ativeElm.ToString();


                                addTreeViewItem(newDisplayName, propInfo.Name, item, ativeElm, true);
                            }
                        }
                    }
                    // The group keeps pValue but is not bindable, so only its element leaves can
                    // be selected.
                    item.Tag = new TreeViewItemTagData(pValue, false);
                    if (item.Items.Count == 0)
                    {
                        // Returning null tells both callers to skip the property.
                        return null;
                    }
 
                    item.Expanded += new RoutedEventHandler(OnTreeViewItem_Expanded);

                    
                }
            }
            else
            {
                // Strings and other non-enumerable values become a single bindable leaf.
                item.Tag = new TreeViewItemTagData(pValue, true);
            }

            return item;
        }

        /// <summary>
        /// Returns an existing child of parentItem whose label equals dispName. That match ignores
        /// the new propValue and isBindable, so elements with the same label collapse into the
        /// first one. Otherwise it creates a child with an icon, a label and tag data, and returns
        /// it.
        /// </summary>
        private TreeViewItem addTreeViewItem(string dispName, string propName, TreeViewItem parentItem, object propValue, bool isBindable)
        {
            // if enumarable, first check if item already created. Or else create item. Different from maprule, maprule is aware of the 
            // complete type name, this one has to check displayname, istead of complete name. displayname, in this case is class name.
            ItemCollection items = parentItem.Items;

            for (int i = 0; i < parentItem.Items.Count; i++)
            {
                TreeViewItem tvi = items[i] as TreeViewItem;
                if (tvi.Header != null)
                {
                    DockPanel panel = tvi.Header as DockPanel;
                    if (panel != null)
                    {
                        // Index 1 is the TextBlock, because every header in this control adds the
                        // image first and the text second.
                        TextBlock tb = panel.Children[1] as TextBlock;
                        if (tb != null && tb.Text == dispName)
                        {
                            return tvi;
                        }
                    }
                }
            }

            
            DockPanel dp = new DockPanel();
            TextBlock tb1 = new TextBlock();
            tb1.Margin = new Thickness(5, 0, 0, 0);
            tb1.Text = dispName;
            string imgFile = "Autodesk.Gis.Map.Workflow.Services.Resources.data_source_14x14.png";
            // Only "Layers" switches to the layer icon. All other collections use the data source
            // icon.
            if (propName.Equals("Layers"))
            {
                imgFile = "Autodesk.Gis.Map.Workflow.Services.Resources.layer_16x16.png";
            }
            System.Windows.Controls.Image image = ImageResourceHelper.GetWPFImage(System.Reflection.Assembly.GetAssembly(this.GetType()), imgFile);
            dp.Children.Add(image);
            dp.Children.Add(tb1);
            TreeViewItem tvi1 = new TreeViewItem();
            tvi1.Header = dp;
            tvi1.Tag = new TreeViewItemTagData(propValue, isBindable);
            parentItem.Items.Add(tvi1);

            return tvi1;

        }

   
        // if both given, data type constraint will apply 
        private bool isAcceptedProperty(PropertyInfo propInfo, Activity activity)
        {
            // only accept Output parameters 
            object[] atts = propInfo.GetCustomAttributes(typeof(CategoryAttribute), true);
            // The first Category attribute must match one of the three parameter categories as
            // resolved by MapSequence.GetCategory. A property without a Category attribute is
            // rejected.
            if (atts == null || atts.Length == 0)
                return false;
            CategoryAttribute catAtt = atts[0] as CategoryAttribute;

            if (catAtt.Category != MapSequence.GetCategory("OutputParameters", catAtt) &&
                catAtt.Category != MapSequence.GetCategory("Optional Input/Output Parameters", catAtt) &&
                catAtt.Category != MapSequence.GetCategory("Required Input/Output Parameters", catAtt))
                return false;

            // bindable attribute has to be true
            atts = propInfo.GetCustomAttributes(typeof(BindableAttribute), true);
            // A missing Bindable attribute passes. Only an explicit Bindable(false) excludes the
            // property.
            if (atts.Length != 0 && !(atts[0] as BindableAttribute).Bindable)
                return false;
            atts = propInfo.GetCustomAttributes(typeof(BindingRulesAttribute), true);
            // If several rules are marked as identifier, the last one found is used. It may stay
            // null.
            BindingRulesAttribute identiAtt = null;
            foreach (BindingRulesAttribute att in atts)
            {
                if (att.IsIdentifier)
                {
                    identiAtt = att;
                }
            }

            // With target rules present, the property is accepted when any rule's CanBindTo
            // approves the source identifier and the current value, and the types are not
            // compared. Without rules, the property must have the same type, a derived type, an
            // assignable type, or hold at least one matching element. Example: a target of type
            // Layer accepts a source List<Layer> that contains one Layer.
            if (this.bindingRuleAtts != null && this.bindingRuleAtts.Length > 0)
            {
                bool accept = false;
                foreach (BindingRulesAttribute att in bindingRuleAtts)
                {
                    object pv = propInfo.GetValue(activity, null);
                    accept = att.CanBindTo(identiAtt, pv);
                    if (accept)
                        break;
                }
                return accept;
            }
            else if (propInfo.PropertyType != propertyType &&
                !propInfo.PropertyType.IsSubclassOf(propertyType) &&
                !propertyType.IsAssignableFrom(propInfo.PropertyType) &&
                !IsEnumerable(propInfo, activity))
                return false;

            return true;
        }


        // if one leaf node selected, Selected event will be handled. No need for deep traversing.
        // Only check the current ticem is what we want
        private void NodeSelected(object sender, RoutedEventArgs e)
        {
            // OriginalSource is the item that was actually selected, not an ancestor the routed
            // event passed through.
            TreeViewItem item = e.OriginalSource as TreeViewItem;
            if (item != null)
            {
                //do not raise animition if is during load.
                if (inLoad)
                    return;

                TreeViewItemTagData tag = item.Tag as TreeViewItemTagData;

                if (!tag.isBindable)
                {
                    // Non-bindable nodes such as activity and group headers are deselected right
                    // away.
                    item.IsSelected = false;
                    return;
                }
                // whenever a new item is selected, previous selected property is valueless
                selectedItem = item;
                // The host reads this through PropertyValue after Selected fires.
                propertyValue = tag.data;

                // The width grows by 10 over 250 ms and reverses automatically, so Completed fires
                // about 500 ms after the click.
                TimeSpan duration = new TimeSpan(0, 0, 0, 0, 250);

                DoubleAnimation animate = new DoubleAnimation(selectedItem.ActualWidth, selectedItem.ActualWidth + 10, new Duration(duration));
                animate.AccelerationRatio = 0.7;
                animate.AutoReverse = true;
                animate.Completed += new EventHandler(animate_Completed);
                if (waitHandle != null)
                {
                    waitHandle.Close();
                }
                // Created in the signalled state. animate_Completed resets it before raising
                // Selected.
                waitHandle = new AutoResetEvent(true);
                selectedItem.BeginAnimation(WidthProperty, animate);

               

            }
        }

        /// <summary>
        /// Runs when the selection animation ends. It raises Selected before closing the editor, so
        /// handlers can still read PropertyValue while the host is open. The editor is closed even
        /// when nobody subscribes.
        /// </summary>
        void animate_Completed(object sender, EventArgs e)
        {
            if (host != null)
            {
                //raise selected event
                waitHandle.Reset();
                if (Selected != null)
                {
                    Selected(sender, e);
                }

                

                //close the editor window whatever
                MapActivityBindUIEditor editor = host as MapActivityBindUIEditor;
                if (editor != null)
                {
                    editor.Close();
                }

            }
        }

        public EventHandler Selected;

        /// <summary>
        /// Walks the whole subtree and deselects every node whose tag marks it as not bindable.
        /// Nodes without TreeViewItemTagData are left as they are, but their children are still
        /// visited.
        /// </summary>
        private void DisableUnBindableItems(TreeViewItem rootItem)
        {
            TreeViewItemTagData tag = rootItem.Tag as TreeViewItemTagData;
            if (tag != null)
            {

                if (!tag.isBindable)
                {
                    rootItem.IsSelected = false;
                }
            }
            foreach (TreeViewItem item in rootItem.Items)
            {
                DisableUnBindableItems(item);
            }
        }

        /// <summary>
        /// Measures each child with unlimited space and maps its bottom-right corner into tvi
        /// coordinates. It grows the target size to the largest extent found, then scrolls a
        /// rectangle from tvi's origin with 50 extra height into view. Example: tvi is 120x20 and
        /// one child's corner maps to (200, 60), so the rectangle is 200x110.
        /// </summary>
        private void MakeTreeViewItemVisible(TreeViewItem tvi)
        {
            if (tvi == null) return;
            // Get the desired size of the tree view item.
            // Start with the size if it was expanded
            Size desiredSize = tvi.DesiredSize;

            Point farPoint;
            //foreach child view item, if its far far right too much, extends it.
            foreach (FrameworkElement child in tvi.Items)
            {

                

                // Measure this child (as though it had infinite space so it will never clip)
                child.Measure(new Size(double.PositiveInfinity, double.PositiveInfinity));

                Size size = child.DesiredSize;

                //extend desiredSize
                farPoint = new Point(size.Width, child.DesiredSize.Height);

                farPoint = child.TranslatePoint(farPoint, tvi);

                // desired size is the maximum width and height (ignoring which is which)
                desiredSize = new Size(Math.Max(desiredSize.Width, farPoint.X), Math.Max(desiredSize.Height, farPoint.Y));

            }
             tvi.BringIntoView(new Rect(0, 0, desiredSize.Width, desiredSize.Height + 50));
            
        
        }


        /// <summary>
        /// Returns false when there is no Category attribute. Otherwise it returns true if the
        /// category is one of the three parameter categories or the property is marked
        /// Bindable(true). Unlike isAcceptedProperty, the Bindable flag alone is enough here.
        /// </summary>
        private bool IsBindable(PropertyInfo propInfo)
        {

            object[] atts = propInfo.GetCustomAttributes(typeof(CategoryAttribute), true);
            if(atts.Length == 0)
                return false;

            CategoryAttribute catAtt = atts[0] as CategoryAttribute;

            atts = propInfo.GetCustomAttributes(typeof(BindableAttribute), true);

            if ((catAtt == null || catAtt.Category != MapSequence.GetCategory("OutputParameters", catAtt)) &&
                (atts.Length == 0 || !(atts[0] as BindableAttribute).Bindable) &&
                (catAtt == null || catAtt.Category != MapSequence.GetCategory("Optional Input/Output Parameters", catAtt)) &&
                (catAtt == null || catAtt.Category != MapSequence.GetCategory("Required Input/Output Parameters", catAtt)))
                return false;

            return true;
        }

        //check property value if it is IEnumerable, Only One type of sub element in IEnumerable. e.g. equal 
        // e.g. binding IEnumerable<FdoDataStore> can bind to Layer.Connection, Layer.Connection
        // then IEnumerable<Connection> can accept it.
        private bool IsEnumerable(PropertyInfo propInfo, Activity activity)
        {
            // True once any element's type equals propertyType or derives from it. A null or
            // non-enumerable value gives false. A string value matches only when propertyType is
            // char, since strings enumerate chars.
            bool isEnumerable = false;
            IEnumerable enumerable = propInfo.GetValue(activity, null) as IEnumerable;
            if (enumerable != null)
            {
                foreach (object elm in enumerable)
                {
                    if (elm.GetType() == propertyType || elm.GetType().IsSubclassOf(propertyType))
                    {
                        isEnumerable = true;
                        break;
                    }
                }
            }
            return isEnumerable;
        }
    }
}
