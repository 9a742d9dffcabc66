/*
 * Builds the activity toolbox: one tab per category, each holding an owner-drawn Windows Forms
 * list of activity toolbox items that can be dragged out. Categories are first gathered into
 * categoryInfos from two sources: utility activity types named in an XML toolbox definition, and
 * activity types found by the plugin manager, grouped by their toolbox category.
 * PrepareAddingToolboxItem then creates each tab with an empty list. LoadToolBoxItems fills a list
 * only once per category, so the Loaded handler fills just the map3dCategoryName tab and fills the
 * others when they are first selected. LoadActivities instead fills every tab up front. While tabs
 * are rebuilt, suppressSelectedChanged blocks this lazy loading.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using Autodesk.Gis.Plugins;
using System.Workflow.ComponentModel.Design;
using AD = Autodesk.Gis.Map.Workflow;
using Autodesk.Gis.Map.Workflow;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using System.Windows.Controls.Primitives;
using System.Workflow.ComponentModel;
using System.Workflow.Activities;
using Autodesk.Gis.Map.Workflow.Resource;
using System.Windows.Forms;
using System.Windows.Forms.Integration;
using System.Collections;
using UserControl = System.Windows.Controls.UserControl;
using ListBox = System.Windows.Forms.ListBox;
using SelectionMode = System.Windows.Forms.SelectionMode;
using IDataObject = System.Windows.Forms.IDataObject;
using DragDropEffects = System.Windows.Forms.DragDropEffects;
using Brush = System.Windows.Media.Brush;
using Color = System.Drawing.Color;
using Pen = System.Drawing.Pen;
using SystemBrushes = System.Drawing.SystemBrushes;
using LinearGradientBrush = System.Drawing.Drawing2D.LinearGradientBrush;
using LinearGradientMode = System.Drawing.Drawing2D.LinearGradientMode;
namespace Autodesk.Gis.Map.Workflow.Services
{
  /// <summary>
  /// Interaction logic for ActivitiesToolboxWindow.xaml
  /// </summary>
  public partial class ActivitiesToolboxWindow : UserControl
  {
    /// <summary>
    /// Keyed by category name; each entry carries the category's types, its list box and its loaded
    /// flag.
    /// </summary>
    private Dictionary<string, CategoryInfo> categoryInfos = new Dictionary<string, CategoryInfo>(); //saves loaded toolbox items
    /// <summary>
    /// True while tabs are rebuilt, so selection changes caused by clearing, adding or preselecting
    /// tabs do not start loading; it starts true until the first load finishes.
    /// </summary>
    private bool suppressSelectedChanged = true;

    private string utilCategoryName = LocalizedStrings.GetString("Utility");
    private string map3dCategoryName = LocalizedStrings.GetString("AutoCADMap3d");
    /// <summary>
    /// Maps a utility activity's qualified type name to its localized display name;
    /// LoadSystemActivityTypes fills it and LoadToolBoxItems reads it.
    /// </summary>
    private Dictionary<string, string> _systemActivities = new Dictionary<string, string>();

    public ActivitiesToolboxWindow()
    {
      InitializeComponent();
      Loaded += new RoutedEventHandler(ActivitiesToolboxWindow_Loaded);
    }

    private void ActivitiesToolboxWindow_Loaded(object sender, RoutedEventArgs e)
    {
      suppressSelectedChanged = true;
      try
      {
        activitiesTab.Items.Clear();
        categoryInfos.Clear();

        // Utility types are gathered before plugins, so a plugin category with the utility
        // category's name is added to that existing type list instead of getting a new entry.
        PreLoadUtilityActivities();
        PreLoadPluginActivities();
        foreach (string category in categoryInfos.Keys)
        {
          CategoryInfo catInfo = categoryInfos[category];
          PrepareAddingToolboxItem(catInfo);
        }
        // Only the default tab's list is filled here; the others wait for
        // OnTabControlSelectionChanged.
        LoadToolBoxItems(map3dCategoryName); //only load active tab items

        // Tabs are ordered by header text, so the dictionary's order does not matter.
        activitiesTab.Items.SortDescriptions.Add(new SortDescription("Header.Text", ListSortDirection.Ascending));
      }
      catch (System.Exception)
      {
      }
      finally
      {
        // Any exception above leaves whatever tabs were already built, and lazy loading is still
        // switched back on.
        suppressSelectedChanged = false;
      }
    }

    /// <summary>
    /// Rebuilds all tabs like the Loaded handler, but fills every category's list at once instead
    /// of lazily.
    /// </summary>
    public void LoadActivities()
    {
      suppressSelectedChanged = true;
      try
      {
        activitiesTab.Items.Clear();
        categoryInfos.Clear();

        PreLoadUtilityActivities(); //pre-load utility items from xml
        PreLoadPluginActivities();  //pre-fetch plugins
        foreach (string category in categoryInfos.Keys)
        {
          //add tabitems and load their activities
          CategoryInfo catInfo = categoryInfos[category];
          PrepareAddingToolboxItem(catInfo);
          LoadToolBoxItems(catInfo.CategoryName);
        }

        activitiesTab.Items.SortDescriptions.Add(new SortDescription("Header.Text", ListSortDirection.Ascending));
      }
      catch (System.Exception)
      {
      }
      finally
      {
        suppressSelectedChanged = false;
      }
    }

    /// <summary>
    /// do system activities prefetching, but don't add
    /// any tabItem or toolboxItem control, because this may
    /// be costful.
    /// </summary>
    private void PreLoadUtilityActivities()
    {
      Toolbox toolbox = null;
      try
      {
        string filePath = string.Empty;
        try
        {
          // The path from options comes first; if reading the options fails or gives an empty
          // path, WorkflowSystemActivitiesToolbox.xml in the application base folder is used.
          filePath = WorkflowOptionsManager.Instance.Options.ApplicationActivitiesFile;
        }
        catch (System.Exception) { }
        if (string.IsNullOrEmpty(filePath))
        {
          filePath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WorkflowSystemActivitiesToolbox.xml");
        }

        //load system activities from xml configuration
        if (File.Exists(filePath))
        {
          toolbox = new Toolbox(filePath);
        }
      }
      catch (System.Exception) { }
      // If no file was found or it could not be loaded, the copy embedded in this assembly is
      // used, and the stream is closed either way.
      if (toolbox == null)
      {
        Stream stream = null;
        try
        {
          stream = this.GetType().Assembly.GetManifestResourceStream("Autodesk.Gis.Map.Workflow.Services.WorkflowSystemActivitiesToolbox.xml");
          if (stream != null)
          {
            toolbox = new Toolbox(stream);
          }
        }
        catch (System.Exception) { }
        finally
        {
          if (stream != null)
            stream.Close();
        }
      }
      // With no toolbox definition at all, the utility category is not created.
      if (toolbox == null)
        return;

      // Type names from the toolbox are looked up only in the assemblies that define
      // IfElseActivity and SuspendActivity.
      List<Type> types = LoadSystemActivityTypes(toolbox, 
        new Assembly[] { 
            Assembly.GetAssembly(typeof(IfElseActivity)),
            Assembly.GetAssembly(typeof(SuspendActivity))
        });
      CategoryInfo catInfo = new CategoryInfo(utilCategoryName,
        false,
        new MapToolboxCategory(utilCategoryName,
          LocalizedStrings.GetString("UtilityActivity"),
          "Resources.Decision.png"),
          types);
      categoryInfos.Add(utilCategoryName, catInfo);
    }

    private void PreLoadPluginActivities()
    {
      Type[] types = null;
      // The plugin manager's static TrustPath points at the workflow activities folder only for
      // this scan, and is restored in finally even if loading throws.
      string oldTrustPath = Autodesk.Gis.Plugins.PluginManager.TrustPath;
      try
      {
        string relativeWFFolder = "Plugins\\Workflow\\Activities";
        Autodesk.Gis.Plugins.PluginManager.TrustPath = relativeWFFolder;
        types = Autodesk.Gis.Plugins.PluginManager.LoadPlugins(
              PluginTrustLevel.FullTrust,
              PluginCriteria.AddIn | PluginCriteria.Interface,
              typeof(Activity));
      }
      catch (System.Exception) { }
      finally
      {
        Autodesk.Gis.Plugins.PluginManager.TrustPath = oldTrustPath;
      }

      // With no plugins, or a failed scan, only the utility category exists.
      if (types == null || types.GetLength(0) == 0)
        return;

      foreach (Type type in types)
      {
        // Abstract activity types, and types without a toolbox category, are skipped.
        if (ActivityHelper.IsActivityAbstract(type))
          continue;

        Type baseType;
        MapToolboxCategory category =
          ActivityHelper.GetCategory(type, out baseType);
        if (category == null)
          continue;

        string curCat = category.Name;
        List<Type> catTypes;
        // Types with the same category name share one CategoryInfo, and the first such type
        // supplies the MapToolboxCategory used for the tab.
        if (categoryInfos.ContainsKey(curCat))
        {
          CategoryInfo tempInfo = categoryInfos[curCat];
          catTypes = tempInfo.Types;
        }
        else
        {
          catTypes = new List<Type>();
          categoryInfos.Add(curCat, new CategoryInfo(curCat, false, category, catTypes));
        }
        catTypes.Add(type);
      }
    }

    /// <summary>
    /// An unknown category counts as not loaded, so the selection handler calls LoadToolBoxItems,
    /// which ignores it.
    /// </summary>
    private bool IsToolBoxLoaded(string categoryName)
    {
      if (!categoryInfos.ContainsKey(categoryName))
        return false;
      CategoryInfo cateInfo = categoryInfos[categoryName];
      if (cateInfo == null)
        return false;
      return cateInfo.ToolBoxItemLoaded;
    }

    private void LoadToolBoxItems(string categoryName)
    {
      // Missing categories, categories already loaded, and categories without types or a list box
      // are ignored, so repeated calls do nothing.
      if (!categoryInfos.ContainsKey(categoryName))
        return;

      CategoryInfo cateInfo = categoryInfos[categoryName];
      if (cateInfo == null || cateInfo.ToolBoxItemLoaded)
        return;

      ListBox listBox = cateInfo.WFListBox;
      if (cateInfo.Types == null || listBox == null)
        return;

      bool isSystem = false;
      if (categoryName == utilCategoryName)
      {
        isSystem = true;
      }

      // Items are keyed by display name, so the list is alphabetical; when two types share a
      // display name, only the last one is kept.
      SortedList<string, ToolboxItem> items = new SortedList<string, ToolboxItem>();
      //create toolbox items from the activity types
      foreach (Type type in cateInfo.Types)
      {
        ToolboxItem item = ActivityHelper.CreateItemForActivityType(type);
        if (item != null)
        {
          // Utility items get a localized name from _systemActivities, and four control-flow types
          // get an embedded icon; IfElse and While reuse the sequence icon.
          if (isSystem)
          {
            Stream icoStream = null;
            Assembly assembly = Assembly.GetAssembly(this.GetType());
            if (type == typeof(ParallelActivity))
            {
              icoStream = assembly.GetManifestResourceStream(
                "Autodesk.Gis.Map.Workflow.Services.Resources.parallel_14x14.ico");
            }
            else if (type == typeof(SequenceActivity))
            {
              icoStream = assembly.GetManifestResourceStream(
                "Autodesk.Gis.Map.Workflow.Services.Resources.sequence_14x14.ico");
            }
            else if (type == typeof(IfElseActivity))
            {
              icoStream = assembly.GetManifestResourceStream(
                "Autodesk.Gis.Map.Workflow.Services.Resources.sequence_14x14.ico");
            }
            else if (type == typeof(WhileActivity))
            {
              icoStream = assembly.GetManifestResourceStream(
                "Autodesk.Gis.Map.Workflow.Services.Resources.sequence_14x14.ico");
            }
            // type.ToString() gives the full type name, which matches the QualifiedName key that
            // was passed to Assembly.GetType.
            if (_systemActivities.ContainsKey(type.ToString())) //replace item.DisplayName
            {
              item.DisplayName = _systemActivities[type.ToString()];
            }
            if (icoStream != null)
            {
              // The icon becomes the item's bitmap, which lb_DrawItem draws at the left of the
              // row.
              item.Bitmap = new Bitmap(icoStream);
            }
          }
          else
          {
            // A plugin item with no name falls back to the display name from ActivityHelper.
            if (string.IsNullOrEmpty(item.DisplayName))
            {
              item.DisplayName = ActivityHelper.GetDisplayName(type);
            }
          }

          items[item.DisplayName] = item;
        }
      }

      // The list is cleared before filling, so a reload cannot add duplicate rows.
      listBox.Items.Clear();
      foreach (string key in items.Keys)
      {
        listBox.Items.Add(items[key]);
      }
      // Setting the loaded flag and dropping the type list make later calls return early and stop
      // the items from being added twice.
      cateInfo.ToolBoxItemLoaded = true;
      cateInfo.Types.Clear();
    }

    /// <summary>
    /// prepare adding win form controls,
    /// the toolbox items themselves are loaded later
    /// </summary>
    /// <param name="catInfo"></param>
    private void PrepareAddingToolboxItem(CategoryInfo catInfo)
    {
      MapToolboxCategory category = catInfo.ToolBoxCategory;
      //create listBox
      ListBox listBox = new ListBox();
      catInfo.WFListBox = listBox;
      listBox.SelectionMode = SelectionMode.One;
      // Each row is a fixed 23 pixels high and drawn by the owner: lb_DrawItem paints every row.
      listBox.ItemHeight = 23;
      listBox.Margin = new System.Windows.Forms.Padding(0);
      listBox.ScrollAlwaysVisible = false;
      listBox.DrawMode = DrawMode.OwnerDrawFixed;
      listBox.DrawItem += new DrawItemEventHandler(lb_DrawItem);
      listBox.MouseMove += new MouseEventHandler(lb_MouseMove);

      // A WindowsFormsHost lets the Windows Forms list sit inside the WPF tab.
      WindowsFormsHost host = new WindowsFormsHost();
      host.Margin = new Thickness(0.0);
      host.Padding = new Thickness(0.0);
      host.Child = listBox;

      ActivityTabItem tabItem = new ActivityTabItem(activitiesTab);
      tabItem.Content = host;
      tabItem.ClipToBounds = false;
      tabItem.ToolTip = category.Tooltip;
      tabItem.SetListBox(listBox);
      // The default tab is selected here while suppressSelectedChanged is still true, so this does
      // not start lazy loading.
      if (category.Name == map3dCategoryName)
      {
        tabItem.IsSelected = true;
      }

      TextBlock text = new TextBlock();
      text.Text = category.Name;
      text.VerticalAlignment = VerticalAlignment.Center;
      // The header must be a TextBlock, because the selection handler reads its Text to find the
      // category and the sort uses Header.Text.
      tabItem.Header = text;

      // Each style resource is applied only if it is found; when none are, the tab keeps its
      // default look.
      if (activitiesTab.TryFindResource("OutlookButtonBackground") != null)
      {
        Brush brush = (Brush)activitiesTab.FindResource("OutlookButtonBackground");
        if (brush != null)
          tabItem.Background = brush;
      }
      if (activitiesTab.TryFindResource("OutlookButtonForeground") != null)
      {
        Brush brush = (Brush)activitiesTab.FindResource("OutlookButtonForeground");
        if (brush != null)
          tabItem.Foreground = brush;
      }
      if (activitiesTab.TryFindResource("OutlookTabItemStyle") != null)
      {
        Style style = (Style)activitiesTab.FindResource("OutlookTabItemStyle");
        if (style != null)
          tabItem.Style = style;
      }
      activitiesTab.Items.Add(tabItem);
    }

    /// <summary>
    /// for userControl drag temp activity class
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void lb_MouseMove(object sender, MouseEventArgs e)
    {
      ListBox currentListBox = sender as ListBox;
      if (currentListBox == null)
        return;

      //if select activityItems
      if (e.Button == MouseButtons.Left)
      {
        // While the left button is down, each selected item is serialized by
        // ActivityToolboxService and dragged; single selection means this is at most one item.
        foreach (ActivityToolboxItem item in currentListBox.SelectedItems)
        {
          IDataObject data =
            ActivityToolboxService.GetInstance().SerializeToolboxItem(item) as IDataObject;
          //initiate drag-drop operation
          currentListBox.DoDragDrop(data, DragDropEffects.All);
        }
      }
    }

    private void lb_DrawItem(object sender, DrawItemEventArgs e)
    {
      // A negative index means there is no item to paint.
      if (e.Index < 0)
      {
        return;
      }

      ActivityToolboxItem fileMenu =
        ((ListBox)sender).Items[e.Index] as ActivityToolboxItem;
      if (fileMenu == null)
        return;

      Graphics g = e.Graphics;
      // Selected rows get a border and a vertical gradient, hot-tracked rows get the same border
      // with lighter colours, and all other rows get the plain window background.
      if ((e.State & DrawItemState.Selected) == DrawItemState.Selected)
      {
        g.FillRectangle(SystemBrushes.Window, e.Bounds);
        Rectangle borderRect = new Rectangle(e.Bounds.X + 1,
                                             e.Bounds.Y + 1,
                                             e.Bounds.Width - 2,
                                             e.Bounds.Height - 2);
        using (Pen borderPen = new Pen(System.Drawing.Color.FromArgb(255, 2, 97, 191), 1))
          g.DrawRectangle(borderPen, borderRect);
        LinearGradientBrush gradBrush = new LinearGradientBrush(borderRect,
                                                                Color.FromArgb(255, 195, 220, 224),
                                                                Color.FromArgb(255, 174, 209, 241),
                                                                LinearGradientMode.Vertical);
        g.FillRectangle(gradBrush, e.Bounds);
        gradBrush.Dispose();
      }
      else if ((e.State & DrawItemState.HotLight) == DrawItemState.HotLight)
      {
        g.FillRectangle(SystemBrushes.Window, e.Bounds);
        Rectangle borderRect = new Rectangle(e.Bounds.X + 1,
                                             e.Bounds.Y + 1,
                                             e.Bounds.Width - 2,
                                             e.Bounds.Height - 2);
        using (Pen borderPen = new Pen(System.Drawing.Color.FromArgb(255, 2, 97, 191), 1))
          g.DrawRectangle(borderPen, borderRect);
        LinearGradientBrush gradBrush = new LinearGradientBrush(borderRect,
                                                          Color.FromArgb(255, 208, 235, 250),
                                                          Color.FromArgb(255, 199, 232, 247),
                                                          LinearGradientMode.Vertical);
        g.FillRectangle(gradBrush, e.Bounds);
        gradBrush.Dispose();

      }
      else
      {
        g.FillRectangle(SystemBrushes.Window, e.Bounds);
      }

      // Text starts after the icon's width plus a 2-pixel margin; for example, a 14-pixel icon
      // puts the text at X+16.
      int offset = 0;
      if (fileMenu.Bitmap != null)
      {
        g.DrawImage(fileMenu.Bitmap, e.Bounds.X + 2, e.Bounds.Y + 2,
          fileMenu.Bitmap.Width, fileMenu.Bitmap.Height);
        offset = fileMenu.Bitmap.Width;
      }

      g.DrawString(fileMenu.DisplayName, e.Font,
        SystemBrushes.ControlText, e.Bounds.X + offset + 2, e.Bounds.Y + 2);
    }

    private List<Type> LoadSystemActivityTypes(Toolbox toolbox, Assembly[] assemblies)
    {
      // Clearing first keeps names from an earlier load out of a reload.
      _systemActivities.Clear();
      List<Type> types = new List<Type>();
      if (toolbox == null || assemblies == null)
      {
        return types;
      }

      //resolve system activity types from the given assemblies
      foreach (string key in toolbox.Keys)
      {
        ActivityInfo info = toolbox[key];

        Type type = null;
        // The first assembly that knows the name wins; names that none of them know are skipped
        // without notice.
        foreach (Assembly assembly in assemblies)
        {
          type = assembly.GetType(info.QualifiedName);
          if (type != null)
            break;
        }
        if (type == null)
        {
          continue;
        }

        // Display names are localized strings looked up by the toolbox entry's Name.
        _systemActivities[info.QualifiedName] = LocalizedStrings.GetString(info.Name);
        types.Add(type);
      }
      return types;
    }

    private void OnTabControlSelectionChanged(object sender, SelectionChangedEventArgs e)
    {
      // Lazy loading: the first time a tab is selected outside a rebuild, its list is filled and
      // the handler returns without marking the event handled.
      if (!suppressSelectedChanged && e.AddedItems.Count > 0)
      {
        TabItem item = e.AddedItems[0] as TabItem;
        if (item != null)
        {
          TextBlock tabTitle = item.Header as TextBlock;
          if (tabTitle != null && !IsToolBoxLoaded(tabTitle.Text)) //if not loaded
          {
            LoadToolBoxItems(tabTitle.Text);
            return;
          }
        }
      }
      // In every other case, the tab control takes focus and the event is marked handled so it
      // does not go on to parent elements.
      activitiesTab.Focus();
      e.Handled = true;
    }
  }
}
