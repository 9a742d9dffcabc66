/*
 * Keeps an undo/redo history of commands in two stacks. AddCommand pushes only commands whose
 * Undoable is true, and it empties the redo stack. Undo calls the newest executed command's Undo
 * and moves that command onto the redo stack. Redo calls Redo and moves the command back. Execute
 * replays the whole executed stack.
 */
using System.Collections.Generic;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class CommandStack
    {
        private Stack<Command> m_execute;
        private Stack<Command> m_unexecute;

       public CommandStack()
        {
            m_execute = new Stack<Command>();
            m_unexecute = new Stack<Command>();
        }

        #region public methods

        public bool Execute(bool allowBreak)
        {
            bool acc = true;
            // Enumerating a Stack yields the newest command first, so the replay runs from the
            // last command added back to the first; each command runs with is_foreground false.
            foreach (Command command in m_execute)
            {
                bool ret = command.Execute(false);
                if (!ret)
                {
                    acc = false;
                }
                // With allowBreak the loop stops at the first failure; without it every command
                // still runs, and the result is false if any of them failed.
                if (allowBreak && !ret)
                {
                    break;               
                }
            }
            return acc;
        }

        public void Clear()
        {
            m_execute.Clear();
            m_unexecute.Clear();
        }

        public bool AddCommand(Command command)
        {
            if (command.Undoable == true)
            {
                m_unexecute.Clear();
                m_execute.Push(command);
                return true;
            }
            return false;
        }

        public bool Undoable
        {
            get
            {
                return m_execute.Count > 0;
            }

        }

        public bool Redoable
        {
            get
            {
                return m_unexecute.Count > 0;
            }
        }
        public bool Undo()
        {
            if(Undoable) 
            {
                Command command = m_execute.Peek();
                bool ret = command.Undo();
                m_execute.Pop();
                m_unexecute.Push(command);
                return ret;
            }
            return false;
         }

        public bool Redo()
        {
            if (Redoable)
            {
                Command command = m_unexecute.Peek();
                bool ret = command.Redo();
                m_unexecute.Pop();
                m_execute.Push(command);
                return ret;
            }
            return false;
        }

        #endregion       
    }
}
