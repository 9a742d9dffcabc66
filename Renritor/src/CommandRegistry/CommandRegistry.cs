/*
 * Keeps a document's commands in registration order, one RegisteredCommand for each method and
 * attribute pair CommandFinder finds on a commands object's type. Register and Unregister change
 * the list and raise Changed. Execute finds a command by name, ignoring case, and invokes its
 * method on its target; a failure goes to the command's handler, or back to the caller where there
 * is none.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Renritor.CommandRegistry.API.Util;

namespace Renritor.CommandRegistry.API
{
    /// <summary>A command registered from a commands object.</summary>
    public class RegisteredCommand
    {
        internal RegisteredCommand(object target, MethodInfo method, TBCommandAttribute attribute, Action<UnhandledExceptionEventArgs> exceptionHandler)
        {
            Target = target;
            Method = method;
            Attribute = attribute;
            ExceptionHandler = exceptionHandler;
            // Where the resource lookup gives null, the caption is the command's name.
            Caption = CommandResources.GetCaption(method.DeclaringType.Assembly, attribute.ResourceKey) ?? attribute.Name;
        }

        public object Target { get; private set; }
        public MethodInfo Method { get; private set; }
        public TBCommandAttribute Attribute { get; private set; }
        public string Name { get { return Attribute.Name; } }
        public string Caption { get; private set; }
        internal Action<UnhandledExceptionEventArgs> ExceptionHandler { get; private set; }
    }

    /// <summary>
    /// The commands of a document by name: registered from the [TBCommand] methods of commands
    /// objects, run by name with their parameters. An exception a command throws goes to its
    /// object's handler (and to the log unless the handler marks it handled); a command
    /// registered without a handler throws it on to the caller.
    /// </summary>
    public class CommandRegistry
    {
        private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(CommandRegistry));
        private readonly List<RegisteredCommand> commands = new List<RegisteredCommand>();

        public event EventHandler Changed;

        public IList<RegisteredCommand> Commands
        {
            // A read-only view: callers cannot add or remove commands, but the view shows later
            // registrations.
            get { return commands.AsReadOnly(); }
        }

        public void Register(object target, Action<UnhandledExceptionEventArgs> exceptionHandler)
        {
            foreach (KeyValuePair<MethodInfo, TBCommandAttribute> command in CommandFinder.Find(target.GetType()))
            {
                // Names are compared ignoring case, so "Zoom" and "ZOOM" clash, whether the
                // earlier command came from another object or from this one.
                if (Find(command.Value.Name) != null)
                    throw new InvalidOperationException("A command named " + command.Value.Name + " is already registered.");
                commands.Add(new RegisteredCommand(target, command.Key, command.Value, exceptionHandler));
            }
            OnChanged();
        }

        public void Unregister(object target)
        {
            // Removes every command of the object, matched by reference and not by Equals; Changed
            // is raised even where none was removed.
            commands.RemoveAll(c => ReferenceEquals(c.Target, target));
            OnChanged();
        }

        public RegisteredCommand Find(string name)
        {
            return commands.Find(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        public void Execute(string name, params object[] parameters)
        {
            RegisteredCommand command = Find(name);
            if (command == null)
                throw new ArgumentException("Unknown command: " + name, "name");
            try
            {
                // The whole parameters array goes as the method's one argument, so a command
                // method takes a single object[]; Execute("Zoom", 2, 3) calls it with { 2, 3 }.
                command.Method.Invoke(command.Target, new object[] { parameters });
            }
            catch (TargetInvocationException e)
            {
                // Invoke wraps what the command throws, so the inner exception is taken out for
                // the caller, the handler and the log.
                if (command.ExceptionHandler == null)
                    throw e.InnerException;
                UnhandledExceptionEventArgs args = new UnhandledExceptionEventArgs(e.InnerException);
                command.ExceptionHandler(args);
                if (!args.Handled)
                    logger.Error("Command " + name + " failed", e.InnerException);
            }
        }

        private void OnChanged()
        {
            // Copying the event to a local keeps the call from hitting null if the last handler
            // unsubscribes after the check.
            EventHandler handler = Changed;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }
    }
}
