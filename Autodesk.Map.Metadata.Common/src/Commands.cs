// Autodesk.Map.Metadata.Common: the map add-on's shared metadata library (commands of a window: each runs from the
// tool strip buttons and menu items bound to it, which follow its Enabled and Checked state), for their
// callers in 058.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Autodesk.Map.Metadata.Common.Commands
{
    public delegate void CommandHandler(Command cmd);

    /// <summary>A command: what it does, how it works out its state, and the items that run it.</summary>
    public class Command
    {
        readonly CommandHandler _execute;
        readonly CommandHandler _update;
        readonly List<ToolStripItem> _items = new List<ToolStripItem>();
        bool _enabled = true;
        bool _checked;

        public Command(string name, CommandHandler execute, CommandHandler update)
        {
            Name = name;
            _execute = execute;
            _update = update;
        }

        public string Name { get; private set; }

        /// <summary>Binds an item: a click runs the command; the item shows its state.</summary>
        public void Bind(ToolStripItem item)
        {
            _items.Add(item);
            item.Click += delegate { Execute(); };
            Apply();
        }

        public bool Enabled
        {
            get { return _enabled; }
            set { _enabled = value; Apply(); }
        }

        public bool Checked
        {
            get { return _checked; }
            set { _checked = value; Apply(); }
        }

        void Apply()
        {
            foreach (ToolStripItem item in _items)
            {
                item.Enabled = _enabled;
                ToolStripButton button = item as ToolStripButton;
                if (button != null) button.Checked = _checked;
                ToolStripMenuItem menuItem = item as ToolStripMenuItem;
                if (menuItem != null) menuItem.Checked = _checked;
            }
        }

        /// <summary>Runs the command when it is enabled.</summary>
        public void Execute()
        {
            if (_enabled && _execute != null) _execute(this);
        }

        /// <summary>Works out the command's state again.</summary>
        public void ProcessUpdates()
        {
            if (_update != null) _update(this);
        }
    }

    /// <summary>The commands of a window by name.</summary>
    public class CommandManager
    {
        readonly Hashtable _commands = new Hashtable();

        public Hashtable Commands { get { return _commands; } }

        public Command Add(Command command)
        {
            _commands[command.Name] = command;
            return command;
        }

        public Command this[string name] { get { return (Command)_commands[name]; } }
    }
}
