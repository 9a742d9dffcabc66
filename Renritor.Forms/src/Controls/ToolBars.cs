using System.Collections.Generic;

namespace Renritor.Forms
{
    /// <summary>The tool bars of a document.</summary>
    public enum DocumentToolbarType
    {
        File,
        Map
    }

    /// <summary>A button of a document tool bar: its text, description and picture, and the script a click runs in the browser.</summary>
    public class ToolBarButton
    {
        private readonly ToolBarButtonWeb web = new ToolBarButtonWeb();

        public string Text { get; set; }

        public string Description { get; set; }

        public string PictureFile { get; set; }

        public ToolBarButtonWeb Web
        {
            get { return web; }
        }
    }

    public class ToolBarButtonWeb
    {
        /// <summary>The script a click on the button runs in the browser.</summary>
        public string OnClickCode { get; set; }
    }

    /// <summary>A tool bar: its buttons in order.</summary>
    public class ToolBar
    {
        private readonly List<ToolBarButton> buttons = new List<ToolBarButton>();

        public ToolBar(DocumentToolbarType type)
        {
            Type = type;
        }

        public DocumentToolbarType Type { get; private set; }

        public List<ToolBarButton> Buttons
        {
            get { return buttons; }
        }
    }

    /// <summary>A document's tool bars by type, each made when first asked for.</summary>
    public class ToolBars
    {
        private readonly Dictionary<DocumentToolbarType, ToolBar> toolBars = new Dictionary<DocumentToolbarType, ToolBar>();

        public ToolBar Item(DocumentToolbarType type)
        {
            ToolBar toolBar;
            if (!toolBars.TryGetValue(type, out toolBar))
                toolBars[type] = toolBar = new ToolBar(type);
            return toolBar;
        }
    }
}
