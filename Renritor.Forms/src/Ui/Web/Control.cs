using Renritor.Forms.Web;

namespace Renritor.Forms.Ui.Web
{
    /// <summary>
    /// How a control is written into a web page (a control's <see cref="Renritor.Forms.Control.Gui"/>):
    /// by default its child controls, each in its own box; a control of its own kind writes its HTML
    /// and calls this for its children.
    /// </summary>
    public class Control
    {
        public Control(Renritor.Forms.Control owner)
        {
            Owner = owner;
        }

        /// <summary>The control this writes.</summary>
        public Renritor.Forms.Control Owner { get; private set; }

        public virtual void Render(Page page)
        {
            foreach (Renritor.Forms.Control child in Owner.Controls)
                child.RenderControl(page);
        }
    }
}

namespace Renritor.Forms.Ui.Interfaces
{
    /// <summary>
    /// What a browser's event reaches by its id: the page posts the id and a value back (see
    /// <see cref="Renritor.Forms.Web.Page.Register"/>), and the web client hands the value to the target.
    /// </summary>
    public interface IWebEventTarget
    {
        string Guid { get; }

        void OnWebEvent(string value);
    }
}
