/*
 * Builds the designer's WPF right-click menus for the selected workflow activities and carries out
 * the command the user picks. ShowContextMenu asks SelectionMenu to classify the current
 * selection, and SelectionMenu hands off to a builder for a MapSequence, another composite
 * activity or a plain activity. The builders add entries through AddCommandMenuItem or
 * AddVerbMenuItem, and each entry stores its MenuCommand and target activity in its Tag.
 * menuItem_Click reads that Tag back: Delete is confirmed with a dialog first, the edit-name
 * command opens a rename dialog and rewrites child bindings, and every other command is invoked
 * directly. A command must already be registered with this service to appear, because entries for
 * unregistered IDs are dropped.
 */
using System;
using System.ComponentModel.Design;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Effects;
using System.Collections;
using System.Collections.Generic;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Design;
using System.Reflection;
using System.Windows;
using Autodesk.Gis.Map.Workflow.ComponentModel;

using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Resource;
using SysWin = System.Windows;

namespace Autodesk.Gis.Map.Workflow.Designer
{
    public class WorkflowMenuService : MenuCommandService
    {
        // Class constants
        private const int EditName = 123;
        /// <summary>
        /// Group GUID for EditNameCommand; together with EditName it forms the ID that the
        /// constructor registers and menuItem_Click compares against.
        /// </summary>
        private static Guid systemActivityCustomMenuItemGroupGuid = new Guid();
        private CommandID EditNameCommand = new CommandID(systemActivityCustomMenuItemGroupGuid, EditName);
        private System.Windows.Forms.PropertyGrid propertyGrid;
        /// <summary>
        /// Stored in each WPF MenuItem's Tag so that menuItem_Click can recover which command to
        /// run and which activity it targets.
        /// </summary>
        internal class MenuItemInfo
        {
            internal MenuCommand MenuCommand;
            internal Activity SelectedActivity;
        }

        /// <summary>
        /// Verb command IDs left out of the composite-activity menu;
        /// SelectionMenuForCompositeActivity checks each verb's ID against this list before adding
        /// it.
        /// </summary>
        private List<int> commandsThatDontMakeSense;
        /// <summary>
        /// Kept so ActivityHelper.SetOwner can give the rename dialog an owner window.
        /// </summary>
        private IServiceProvider serviceProvider;

        /// <summary>
        /// Verb IDs that SelectionMenuForCompositeActivity treats specially, offering each only
        /// when the activity is not already at that end of its parent's branches.
        /// </summary>
        private enum MoveCommands
        {
            Left = 8195,
            Right = 8196
        }

        public WorkflowMenuService(IServiceProvider provider, System.Windows.Forms.PropertyGrid propertyGrid)
            : base(provider)
        {
            this.propertyGrid = propertyGrid;
            this.serviceProvider = provider;
            commandsThatDontMakeSense = new
                List<int>(new int[] {
                    8192,
                    8193,
                    8194,
                    8292,
                    8293,
                    8294 } );

            // Registering the edit-name command lets FindCommand locate it in AddCommandMenuItem;
            // it has no handler because menuItem_Click performs the rename itself instead of
            // invoking the command.
            AddCommand(new MenuCommand(null, EditNameCommand));
        }

        public override void ShowContextMenu(CommandID menuID, int x, int y)
        {
            // The base call runs first; the WPF menu is built afterwards and only for the
            // selection menu ID, so any other menu ID gets nothing beyond the base behaviour.
            base.ShowContextMenu(menuID, x, y);
            System.Windows.Controls.ContextMenu menu = null;
            if (menuID == WorkflowMenuCommands.SelectionMenu)
            {
                menu = SelectionMenu();
            }


            // A null menu (root selected, empty selection, or a multiple selection without a
            // MapSequence) is never opened, and neither is a menu with no entries.
            if (menu != null && menu.Items.Count > 0)
            {
                // Opens at the mouse pointer with an opaque light-gray background.
                menu.Placement = System.Windows.Controls.Primitives.PlacementMode.MousePoint;
                menu.Background = new SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 245, 245, 245));
                menu.IsOpen = true;
            }
        }

        private void menuItem_Click(object sender, RoutedEventArgs e)
        {
            System.Windows.Controls.MenuItem menuItem = sender as System.Windows.Controls.MenuItem;
            if (menuItem != null && (menuItem.Tag is MenuItemInfo))
            {
                MenuItemInfo menuItemInfo = menuItem.Tag as MenuItemInfo;
                MenuCommand menuCommand = menuItemInfo.MenuCommand;
                Activity activity = menuItemInfo.SelectedActivity;
                // Delete runs only after the user answers Yes in a warning dialog that names the
                // activity; any other answer leaves the workflow unchanged.
                if (StandardCommands.Delete == menuCommand.CommandID
                    && activity != null)
                {
                    string activityName = activity.Name;
                    // A MapSequence is named in the prompt by its DisplayName rather than its
                    // internal Name.
                    if (activity is MapSequence)
                    {
                        activityName = (activity as MapSequence).DisplayName;
                    }
                    string title = LocalizedStrings.GetString("DeleteActivityPromptHeader");
                    string content = string.Format(LocalizedStrings.GetString("DeleteActivityPromptText"), activityName);
                    int result = SimpleUserInteracting.ShowTaskDialog(title, content, Autodesk.Windows.TaskDialogIcon.Warning, Autodesk.Windows.TaskDialogCommonButtons.Yes | Autodesk.Windows.TaskDialogCommonButtons.No);
                    if (result == (int)System.Windows.Forms.DialogResult.Yes)
                    {
                        menuCommand.Invoke();
                    }
                }
                else if (EditNameCommand == menuCommand.CommandID &&
                    activity != null)
                {
                    // Editing system activity name

                    SystemActivityEditor editor = new SystemActivityEditor(activity);
                    editor.DisplayName = activity.Name;
                    // The name is captured before the dialog so a rename can be detected
                    // afterwards; the dialog changes the activity itself.
                    string oldName = activity.Name;

                    ActivityHelper.SetOwner(serviceProvider, editor);
                    editor.WindowStartupLocation = WindowStartupLocation.CenterOwner;

                    editor.ShowDialog();

                    // If activity name is changed:
                    // 1. Update binding, if the binding is bind to activity name
                    // 2. Fire componentChange event
                    if (oldName != activity.Name)
                    {
                        updateInnerBinding(activity, oldName, activity.Name);
                        IComponentChangeService changeService = GetService(typeof(IComponentChangeService)) as IComponentChangeService;
                        if (changeService != null)
                        {
                            ActivityHelper.RaiseComponentChanged(changeService, activity, "Name", oldName, activity.Name);
                        }
                    }
                }
                else
                {
                    // Every other command, such as the verbs, Copy, Expand, Collapse, Enable and
                    // Disable, runs without confirmation, and so does Delete when no activity is
                    // attached.
                    menuCommand.Invoke();
                }
            }
        }


        /// <summary>
        /// Walks all descendants of a composite activity depth-first and renames ActivityBind
        /// references from oldName to newName; the activity's own bindings are not checked, and a
        /// non-composite activity returns at once. For example, renaming a sequence from sequence1
        /// to loadData changes every descendant binding whose Name is sequence1 to loadData, at any
        /// nesting level.
        /// </summary>
        private void updateInnerBinding(Activity activity, string oldName, string newName)
        {
            CompositeActivity parent = activity as CompositeActivity;
            if (parent == null)
            {
                return;
            }
            foreach (Activity childActivity in parent.Activities)
            {
                Type activityType = childActivity.GetType();
                PropertyInfo[] properties = activityType.GetProperties(BindingFlags.Instance | BindingFlags.Public);
                foreach (PropertyInfo property in properties)
                {
                    // Only public instance properties backed by a DependencyProperty registered
                    // under the same name on the child's type can carry a binding; all other
                    // properties are skipped.
                    System.Workflow.ComponentModel.DependencyProperty dependencyProperty = System.Workflow.ComponentModel.DependencyProperty.FromName(property.Name, activityType);
                    if (dependencyProperty != null)
                    {
                        ActivityBind binding = childActivity.GetBinding(dependencyProperty) as ActivityBind;
                        // Bindings with a different Name, and bound values that are not
                        // ActivityBind, are left untouched.
                        if (binding != null && binding.Name == oldName)
                        {
                            binding.Name = newName;
                        }
                    }

                }
                // Recursion reaches grandchildren; leaf activities stop at the CompositeActivity
                // check.
                updateInnerBinding(childActivity, oldName, newName);
            }
        }

        private ContextMenu CreateMenu()
        {
            System.Windows.Controls.ContextMenu menu = new System.Windows.Controls.ContextMenu();
            // StaysOpen set to false lets the menu close when the user clicks elsewhere.
            menu.StaysOpen = false;
            // Each menu and each entry merges its own Aero theme dictionary, since
            // GetThemeDictionary builds a new one on every call.
            menu.Resources.MergedDictionaries.Add(GetThemeDictionary());

            return menu;
        }

        private ResourceDictionary GetThemeDictionary()
        {
            // Relative pack URI to the Aero normal-color theme XAML inside the
            // PresentationFramework.Aero assembly.
            System.Uri resourcelLocater = new
                System.Uri("/PresentationFramework.Aero;V3.0.0.0;31bf3856ad364e35;component\\" +
                "themes/aero.normalcolor.xaml", System.UriKind.Relative);
            ResourceDictionary resourceDictionary = new ResourceDictionary();
            resourceDictionary.Source = resourcelLocater;
            return resourceDictionary;
        }

        private MenuItem CreateMenuItem()
        {
            MenuItem menuItem = new MenuItem();
            menuItem.Resources.MergedDictionaries.Add(GetThemeDictionary());

            return menuItem;
        }

        private System.Windows.Controls.ContextMenu SelectionMenu()
        {
            System.Windows.Controls.ContextMenu menu = null;
            ISelectionService selectionService = GetService(typeof(ISelectionService)) as ISelectionService;

            WorkflowOptionsManager optionsManager = WorkflowOptionsManager.Instance;
            IWorkflowOptions options = optionsManager.Options;

            Type rootWorkflowType = options.WorkflowType;
            // The comparison is on exact runtime type, so a subclass of the configured workflow
            // type is not treated as the root.
            if (selectionService.PrimarySelection.GetType() == rootWorkflowType)
            {
                menu = SelectionMenuForRootDesigner();
            }
            else
            {
                ICollection selection = selectionService.GetSelectedComponents();

                // With several objects selected, a menu appears only if all of them are activities
                // and at least one is a MapSequence, and it holds only the shared entries. For
                // example, a code activity plus a MapSequence gives Delete, Copy and the toggle
                // for that MapSequence, while a MapSequence plus a non-activity gives no menu.
                if (selection.Count > 1)
                {
                    bool isActivityCountAndMapSequenceCount1 = true;
                    Activity selectedActivity = null;
                    foreach (Object activity in selection)
                    {
                        if (!(activity is Activity))
                        {
                            isActivityCountAndMapSequenceCount1 = false;
                            break;
                        }
                        if (isActivityCountAndMapSequenceCount1 && activity is MapSequence)
                        {
                            // The variable ends up holding the last selected MapSequence, or null
                            // when no MapSequence is selected.
                            selectedActivity = activity as MapSequence;
                        }
                    }
                    if (isActivityCountAndMapSequenceCount1 && selectedActivity != null)
                    {
                        // If selected more than 1 activities, but one of them is mapSequence, use 
                        // activity menu
                        menu = SelectionMenuForAllActivities(selectedActivity);
                    }
                }
                else if (selection.Count == 1)
                {
                    // A single selection is read through the enumerator because ICollection has no
                    // indexer.
                    IEnumerator enumerator = selection.GetEnumerator();
                    enumerator.MoveNext();
                    Object selectObject = enumerator.Current;
                    Activity activity = selectObject as Activity;
                    bool isComposite = selectObject is CompositeActivity;
                    bool isActivity = (activity != null);
                    bool isMapSequence = selectObject is MapSequence;
                    bool isHitTest = selectObject is HitTestInfo;

                    // MapSequence is tested first, so it gets its verb menu even if it also
                    // matches the composite test; a selected object that is not an activity leaves
                    // the menu null.
                    if (activity != null)
                    {
                        if (isMapSequence)
                        {
                            // Activity is MapSequence
                            menu = SelectionMenuForMapSequence(activity as MapSequence);
                        }
                        else if (isComposite)
                        {
                            // Activity is composite, but not a MapSequence
                            menu = SelectionMenuForCompositeActivity(
                                activity as CompositeActivity);
                        }
                        else if (isActivity)
                        {
                            menu = SelectionMenuForAllActivities(activity);
                        }
                    }
                }
            }

            return menu;
        }

        /// <summary>
        /// Adds one entry for a command already registered with this service; when FindCommand
        /// returns null the call adds nothing, so the menu lacks that entry without any error.
        /// </summary>
        private void AddCommandMenuItem(Activity activity, ContextMenu menu, CommandID commandId, string commandName, System.Windows.Controls.Image image)
        {
            MenuCommand menuCommand = FindCommand(commandId);

            if (menuCommand == null)
            {
                return;
            }
            MenuItem menuItem = CreateMenuItem();

            System.Windows.Controls.Label label = new System.Windows.Controls.Label();

            label.VerticalContentAlignment = System.Windows.VerticalAlignment.Center;
            label.Margin = new System.Windows.Thickness(1.0);
            label.Padding = new System.Windows.Thickness(-2.0);
            // The label becomes the item's header and targets the item; the image is optional and
            // is skipped when null.
            label.Target = menuItem as UIElement;
            label.Content = commandName;

            menuItem.Header = label;

            if (image != null)
            {
                menuItem.Icon = image;
            }

            menuItem.Tag = new MenuItemInfo() { MenuCommand = menuCommand, 
                SelectedActivity = activity };

            menuItem.Click += new RoutedEventHandler(menuItem_Click);

            menu.Items.Add(menuItem);
        }

        /// <summary>
        /// Works like AddCommandMenuItem but takes the verb object directly, without FindCommand,
        /// and picks the icon from the verb's text or type.
        /// </summary>
        private void AddVerbMenuItem(
            ContextMenu menu, DesignerVerb verb, Activity activity)
        {
            MenuItem menuItem = CreateMenuItem();

            System.Windows.Controls.Label label = new System.Windows.Controls.Label();

            label.VerticalContentAlignment = System.Windows.VerticalAlignment.Center;
            label.Margin = new System.Windows.Thickness(1.0);
            label.Padding = new System.Windows.Thickness(-2.0);
            label.Target = menuItem as UIElement;
            label.Content = verb.Text;

            menuItem.Header = label;
            menuItem.Tag = new MenuItemInfo() { MenuCommand = verb, 
                SelectedActivity = activity };
            menuItem.Click += new RoutedEventHandler(menuItem_Click);

            // The PromptAtRuntime branch reads sequenceActivity, which is non-null here because
            // this method is called only from SelectionMenuForMapSequence.
            MapSequence sequenceActivity = activity as MapSequence;
            if (verb.Text == LocalizedStrings.GetString("SetupParameters"))
            {
                menuItem.Icon = ImageResourceHelper.GetWPFImage(
                    this.GetType().Assembly, "Autodesk.Gis.Map.Workflow.Designer.Resources.edit_activity_parameters.ico");
            }
            else if (verb.Text == LocalizedStrings.GetString("PromptAtRuntime"))
            {
                // The icon follows the current setting: a sequence that does not prompt shows the
                // do-not-prompt icon, otherwise the prompt-options icon.
                if (!sequenceActivity.PromptAtRuntime)
                {
                    menuItem.Icon = ImageResourceHelper.GetWPFImage(
                        this.GetType().Assembly, "Autodesk.Gis.Map.Workflow.Designer.Resources.do_not_prompt_for_parameters.ico");
                }
                else
                {
                    menuItem.Icon = ImageResourceHelper.GetWPFImage(
                        this.GetType().Assembly , "Autodesk.Gis.Map.Workflow.Designer.Resources.prompt_options.ico");
                }
            }
            else
            {
                // Verbs of type MapActivityDesignerVerb show the image for their TargetType,
                // scaled to 16 by 16; any other verb gets no icon.
                MapActivityDesignerVerb mapVerb = verb as MapActivityDesignerVerb;
                if (mapVerb != null)
                {
                    System.Windows.Controls.Image thumb = ImageResourceHelper.GetWPFImage(mapVerb.TargetType);
                    thumb.Height = 16.0;
                    thumb.Width = 16.0;
                    menuItem.Icon = thumb;
                }
            }

            menu.Items.Add(menuItem);
        }

        /// <summary>
        /// Appends the entries shared by every activity menu: Delete, Copy and an Enable or Disable
        /// toggle, in that order.
        /// </summary>
        private void AddMenuItemForAllActivities(
            ContextMenu menu, Activity activity)
        {
            Assembly assembly = this.GetType().Assembly;
            // Delete is withheld from a SequenceActivity branch of a ParallelActivity with two or
            // fewer branches. For example, with two branches neither one gets Delete, while with
            // three branches each one does.
            if (!(activity is SequenceActivity
                && activity.Parent is ParallelActivity
                && activity.Parent.Activities.Count <= 2))
            {
                AddCommandMenuItem(
                   activity,
                   menu,
                   StandardCommands.Delete,
                   LocalizedStrings.GetString("Delete"),
                   ImageResourceHelper.GetWPFImage(
                       assembly,
                       "Autodesk.Gis.Map.Workflow.Designer.Resources.delete_workflow_activity.ico"));
            }

            AddCommandMenuItem(
                activity,
                menu,
                StandardCommands.Copy,
                LocalizedStrings.GetString("Copy"),
                ImageResourceHelper.GetWPFImage(
                    assembly,
                    "Autodesk.Gis.Map.Workflow.Designer.Resources.copy.ico"));

            // The toggle offers the opposite of the current state: an enabled activity gets
            // Disable, and a disabled one gets Enable.
            CommandID menuCommandId = activity.Enabled
                ? WorkflowMenuCommands.Disable
                : WorkflowMenuCommands.Enable;

            String commandName = activity.Enabled
                ? LocalizedStrings.GetString("DisableActivity")
                : LocalizedStrings.GetString("EnableActivity");

            // These icons come from the assembly that defines MapSequence, not from this designer
            // assembly.
            string path = "Autodesk.Gis.Map.Workflow.Services.Resources.";
            String imageName = activity.Enabled
                ? path + "enable_activity.ico"
                : path + "disable_activity.ico";
                

            AddCommandMenuItem(
                activity,
                menu,
                menuCommandId,
                commandName,
                ImageResourceHelper.GetWPFImage(
                    typeof(MapSequence).Assembly,
                    imageName));
        }

        /// <summary>
        /// Menu for plain activities and for multiple selections that include a MapSequence,
        /// holding only the shared entries.
        /// </summary>
        private System.Windows.Controls.ContextMenu SelectionMenuForAllActivities(Activity activity)
        {
            System.Windows.Controls.ContextMenu menu = CreateMenu();

            AddMenuItemForAllActivities(menu, activity);

            return menu;
        }

        private System.Windows.Controls.ContextMenu SelectionMenuForMapSequence(MapSequence activity)
        {
            // A null argument gives a null menu, which ShowContextMenu does not open.
            if (activity == null)
            {
                return null;
            }

            System.Windows.Controls.ContextMenu menu = CreateMenu();

            List<ActivityDesignerVerb> verbs = activity.GetVerbs();
            // The separator is added only when verbs exist, so a MapSequence without verbs gets
            // just the shared entries.
            if (verbs.Count > 0)
            {
                foreach (DesignerVerb verb in verbs)
                {
                    AddVerbMenuItem(menu, verb, activity);
                }

                System.Windows.Controls.Separator separator = new System.Windows.Controls.Separator();
                separator.Margin = new System.Windows.Thickness(0.0);
                menu.Items.Add(separator);
            }

            AddMenuItemForAllActivities(menu, activity);

            return menu;
        }

        /// <summary>
        /// Builds the menu for composite activities other than MapSequence in this order: Expand or
        /// Collapse, rename, a separator, the shared entries, and then the service-wide verbs that
        /// pass filtering.
        /// </summary>
        private System.Windows.Controls.ContextMenu SelectionMenuForCompositeActivity(CompositeActivity activity)
        {
            System.Windows.Controls.ContextMenu menu = CreateMenu();

            Assembly assembly = this.GetType().Assembly;

            // Expand and Collapse are not offered for a SequenceActivity branch of a
            // ParallelActivity or for an IfElseBranchActivity; otherwise the designer's Expanded
            // state decides which one appears.
            if (!(activity is SequenceActivity
                && activity.Parent is ParallelActivity))
            {
                if (!(activity is IfElseBranchActivity))
                {
                    IDesignerHost designerHost =
                    GetService(typeof(IDesignerHost)) as IDesignerHost;
                    CompositeActivityDesigner designer =
                        designerHost.GetDesigner(activity) as CompositeActivityDesigner;
                    if (!designer.Expanded)
                    {
                        AddCommandMenuItem(
                        activity,
                        menu,
                        WorkflowMenuCommands.Expand,
                        LocalizedStrings.GetString("Expand"),
                        ImageResourceHelper.GetWPFImage(
                            assembly,
                            "Autodesk.Gis.Map.Workflow.Designer.Resources.expand_all.ico"));
                    }
                    else
                    {
                        AddCommandMenuItem(
                        activity,
                        menu,
                        WorkflowMenuCommands.Collapse,
                        LocalizedStrings.GetString("Collapse"),
                        ImageResourceHelper.GetWPFImage(
                            assembly,
                            "Autodesk.Gis.Map.Workflow.Designer.Resources.collapse_all.ico"));
                    }
                }
            }

            // Found by FindCommand because the constructor registered EditNameCommand; it has no
            // icon.
            AddCommandMenuItem(activity, menu, EditNameCommand, LocalizedStrings.GetString("EditSystemActivityName"), null);

            System.Windows.Controls.Separator mapSequenceSeparator = new System.Windows.Controls.Separator();
            mapSequenceSeparator.Margin = new System.Windows.Thickness(0.0);
            menu.Items.Add(mapSequenceSeparator);

            AddMenuItemForAllActivities(menu, activity);

            bool hasCommandsThatCanBeUsed = false;
            // These are the service-wide designer verbs, not the activity's own; a separator comes
            // before the first verb entry that passes the checks, and at most one such separator
            // is added.
            foreach (DesignerVerb verb in Verbs)
            {
                if (!commandsThatDontMakeSense.Contains(verb.CommandID.ID))
                {
                    // Windows Forms verb text marks access keys with '&' while WPF uses '_', so
                    // the marker is converted.
                    string verbText = verb.Text.Replace('&', '_');

                    if (verb.CommandID.ID == (int)MoveCommands.Left)
                    {
                        if (this.parentHasMoreThanOneBranches(activity))
                        {
                            ActivityCollection items = activity.Parent.Activities;
                            // Move left is offered unless the activity is already the first
                            // branch. For example, in an IfElse with branches A, B and C, A gets
                            // only move right, B gets both, and C gets only move left.
                            if (items[0] != activity)
                            {
                                if (!hasCommandsThatCanBeUsed)
                                {
                                    mapSequenceSeparator = new System.Windows.Controls.Separator();
                                    mapSequenceSeparator.Margin = new System.Windows.Thickness(0.0);
                                    menu.Items.Add(mapSequenceSeparator);
                                    hasCommandsThatCanBeUsed = true;
                                }
                                AddCommandMenuItem(activity, menu, verb.CommandID, verbText, null);
                            }
                        }
                    }
                    else if (verb.CommandID.ID == (int)MoveCommands.Right)
                    {
                        if (this.parentHasMoreThanOneBranches(activity))
                        {
                            ActivityCollection items = activity.Parent.Activities;
                            if (items[items.Count - 1] != activity)
                            {
                                if (!hasCommandsThatCanBeUsed)
                                {
                                    mapSequenceSeparator = new System.Windows.Controls.Separator();
                                    mapSequenceSeparator.Margin = new System.Windows.Thickness(0.0);
                                    menu.Items.Add(mapSequenceSeparator);
                                    hasCommandsThatCanBeUsed = true;
                                }
                                AddCommandMenuItem(activity, menu, verb.CommandID, verbText, null);
                            }
                        }
                    }   
                    else
                    {
                        if (!hasCommandsThatCanBeUsed)
                        {
                            mapSequenceSeparator = new System.Windows.Controls.Separator();
                            mapSequenceSeparator.Margin = new System.Windows.Thickness(0.0);
                            menu.Items.Add(mapSequenceSeparator);
                            hasCommandsThatCanBeUsed = true;
                        }
                        AddCommandMenuItem(activity, menu, verb.CommandID, verbText, null);
                    }
                }
            }

            return menu;
        }

        /// <summary>
        /// Returns true whenever the parent is an IfElseActivity or ParallelActivity, without
        /// checking the branch count; a null parent gives false.
        /// </summary>
        private bool parentHasMoreThanOneBranches(Activity activity)
        {
            if (activity.Parent != null)
            {
                if (activity.Parent is IfElseActivity || activity.Parent is ParallelActivity)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Returning null means no custom menu is shown when the root workflow itself is selected.
        /// </summary>
        private System.Windows.Controls.ContextMenu SelectionMenuForRootDesigner()
        {
            return null;
        }

        /// <summary>
        /// Returns null, so no connector menu is built.
        /// </summary>
        private System.Windows.Controls.ContextMenu SelectionMenuForConnector()
        {
            return null;
        }
    }
}
