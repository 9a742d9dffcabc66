/*
 * Maps one customization tree node to a help topic id, a help file name and a key prefix, which
 * are then used to fetch localized header, body and link text. The constructor picks a topic for
 * each known node type. Collection nodes such as toolbars, menus, panels and ribbon nodes get an
 * "All_" prefix unless their parent is a workspace node. HasInformation is true only when a topic
 * was chosen. The text properties build a resource key on every read and look it up through
 * LocalResources.
 */
namespace Autodesk.AutoCAD.Customization
{
  public class InformationRetriever
  {
    /// <summary>
    /// Member names become the last part of the resource key, so renaming one changes which string
    /// is looked up.
    /// </summary>
    private enum Section { Header, Body, LinkText }

    private const string kPrefix = "INF_";

    private NodeTypes m_nodeType;
    private bool m_haveInformation;
    /// <summary>
    /// Either "" or "All_", inserted between kPrefix and the node type name in every resource key.
    /// </summary>
    private string m_all_prefix;
    private string m_helpfileName;
    private string m_topicId;

    public InformationRetriever(CUITreeNode node)
    {
      m_nodeType = node.NodeType;
      m_all_prefix = "";
      m_helpfileName = null;
      m_topicId = null;

      // Node types without a case, such as Workspace, leave m_topicId null, so HasInformation ends
      // up false.
      switch (m_nodeType)
      {
        case NodeTypes.Workspaces:
          m_helpfileName = "Link to User's Guide... Use Workspaces";
          m_topicId = "UseWorkspaces";
          break;

        case NodeTypes.Workspace:
          break;

        case NodeTypes.ToolBars:
          // A ToolBars node directly under a workspace node gets "", so its header key is
          // "INF_ToolBars_Header"; anywhere else the key is "INF_All_ToolBars_Header".
          m_all_prefix = (node.Parent is CUIWorkspaceNode) ? "" : "All_";
          m_topicId = "CustomizeToolbars";
          break;

        case NodeTypes.Menus:
          m_all_prefix = (node.Parent is CUIWorkspaceNode) ? "" : "All_";
          m_topicId = "CustomizeMenus";
          break;

        case NodeTypes.ShortcutMenus:
          m_topicId = "CustomizeShortcutMenus";
          break;

        case NodeTypes.LispFiles:
          m_topicId = "CustomizeLISPFiles";
          break;

        case NodeTypes.MouseButtons:
          m_topicId = "CustomizeMouseButtons";
          break;

        case NodeTypes.Legacy:
          m_topicId = "CustomizeLegacyInterfaceElements";
          break;

        case NodeTypes.PartialCUIFiles:
          m_topicId = "CustomizePartialCUIFiles";
          break;

        case NodeTypes.TabletButtons:
          m_topicId = "CustomizeTabletButtons";
          break;

        case NodeTypes.TabletMenus:
          m_topicId = "CustomizeTabletMenus";
          break;

        case NodeTypes.ScreenMenus:
          m_topicId = "CustomizeScreenMenus";
          break;

        case NodeTypes.ImageMenus:
          m_topicId = "CustomizeImageTileMenus";
          break;

        case NodeTypes.KeyboardShortCuts:
        // These three node types share one help topic.
        case NodeTypes.ShortcutKeys:
        case NodeTypes.TemporaryOverrides:
          m_topicId = "CustomizeKeyboardShortcuts";
          break;

        case NodeTypes.Panels:
          m_all_prefix = (node.Parent is CUIWorkspaceNode) ? "" : "All_";
          m_topicId = "CustomizeDashboardPanels";
          break;

        case NodeTypes.RibbonTabSet:
          m_all_prefix = (node.Parent is CUIWorkspaceNode) ? "" : "All_";
          m_topicId = "CustomizeRibbonTabs";
          break;

        case NodeTypes.RibbonPanels:
          m_all_prefix = (node.Parent is CUIWorkspaceNode) ? "" : "All_";
          m_topicId = "CustomizeRibbonPanels";
          break;

        case NodeTypes.DoubleClickActions:
          m_topicId = "CreateDoubleClickAction";
          break;

        case NodeTypes.QuickProperty:
          m_topicId = "CustomizeQuickProperties";
          break;

        case NodeTypes.RibbonRoot:
          m_all_prefix = (node.Parent is CUIWorkspaceNode) ? "" : "All_";
          m_topicId = "CustomizeRibbon";
          break;

        case NodeTypes.RibbonContextualTabStates:
          m_all_prefix = (node.Parent is CUIWorkspaceNode) ? "" : "All_";
          m_topicId = "CustomizeRibbonContextualTabStates";
          break;

        case NodeTypes.QuickAccessToolbars:
          m_topicId = "CustomizeQuickAccessToolbars";
          break;
      }
      m_haveInformation = (null != m_topicId);
      // The default help file is applied only when a case left it null, so Workspaces keeps the
      // value set in its own case.
      if (m_haveInformation && (m_helpfileName == null))
      {
        m_helpfileName = "aclt181.chm";
      }
    }

    private string getResource(Section section)
    {
      // Nothing is cached, and the key is built from the enum names. For example, a Menus node
      // outside a workspace with Section.Body yields "INF_All_Menus_Body".
      string s = kPrefix + m_all_prefix + m_nodeType.ToString() + "_" + section.ToString();
      return LocalResources.GetString(s);
    }

    public bool HasInformation { get { return m_haveInformation; } }
    /// <summary>
    /// These lookups run even when HasInformation is false, and then use a key for a node type that
    /// has no topic.
    /// </summary>
    public string Header { get { return getResource(Section.Header); } }
    public string Body { get { return getResource(Section.Body); } }
    public string LinkText { get { return getResource(Section.LinkText); } }
    public string HelpfileName { get { return m_helpfileName; } }
    public string TopicId { get { return m_topicId; } }
  }
}
