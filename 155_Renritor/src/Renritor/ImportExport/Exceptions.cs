using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;

namespace Renritor.ImportExport.Exceptions
{
    /// <summary>Handles an exception: shows what it means; false where it is not one it knows.</summary>
    public interface IExceptionHandler
    {
        bool Handle(System.Exception exception);
    }

    /// <summary>
    /// A handler of a chain: the exception is handled by the derived class where it knows it, else
    /// by the handlers added to the chain, in their order. Errors go to a message box, or (where the
    /// handler is made without one) to the command line of the active drawing.
    /// </summary>
    public abstract class ExceptionHandlerBase : IExceptionHandler
    {
        private readonly List<IExceptionHandler> chain = new List<IExceptionHandler>();
        private readonly bool showMessageBox;

        protected ExceptionHandlerBase(bool showMessageBox)
        {
            this.showMessageBox = showMessageBox;
        }

        public bool Handle(System.Exception exception)
        {
            if (HandleDerived(exception))
                return true;
            foreach (IExceptionHandler next in chain)
                if (next.Handle(exception))
                    return true;
            return false;
        }

        /// <summary>Adds a handler asked after this one; a handler is added once.</summary>
        public void AddToHandlerChain(IExceptionHandler next)
        {
            if (null != next && next != this && !chain.Contains(next))
                chain.Add(next);
        }

        /// <summary>Handles the exceptions the derived class knows; false for any other.</summary>
        protected virtual bool HandleDerived(System.Exception exception)
        {
            return false;
        }

        protected void ShowError(string message)
        {
            Document document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            if (showMessageBox || null == document)
                MessageBox.Show(message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            else
                document.Editor.WriteMessage("\n" + message + "\n");
        }
    }
}
