// Stand-in for the CAD program itself: loads plug-ins as the program does, registers their
// commands and runs them from lines of input (see README: mono out/CadHost.exe plugin.dll ...).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Internal.InfoCenter;
using Autodesk.Windows;

namespace CadHost
{
    public static class Host
    {
        private static TextReader input = TextReader.Null;
        private static TextWriter output = TextWriter.Null;
        private static readonly Dictionary<string, MethodInfo> commands = new Dictionary<string, MethodInfo>(StringComparer.OrdinalIgnoreCase);
        private static readonly Dictionary<Type, object> commandObjects = new Dictionary<Type, object>();
        private static readonly List<IExtensionApplication> applications = new List<IExtensionApplication>();

        [STAThread]
        public static void Main(string[] args)
        {
            Run(args, Console.In, Console.Out);
        }

        /// <summary>Starts afresh with one new drawing, loads the plug-ins, runs the commands named by
        /// the input lines (prompts take the lines after them) and, at the end of input, terminates the
        /// plug-ins' extension applications.</summary>
        public static void Run(string[] pluginPaths, TextReader input, TextWriter output)
        {
            Host.input = input;
            Host.output = output;
            commands.Clear();
            commandObjects.Clear();
            applications.Clear();
            HostApplicationServices.Current = new CadHostServices();
            ComponentManager.InfoCenterToolBar = new InfoToolbar();
            Database database = new Database(true, false);
            Application.DocumentManager = new DocumentCollection(new Document(database));
            HostApplicationServices.WorkingDatabase = database;

            RegisterCommands(typeof(HostCommands));
            foreach (string path in pluginPaths)
                Report(() => Load(Assembly.LoadFrom(Path.GetFullPath(path))));
            try
            {
                string line;
                while ((line = input.ReadLine()) != null)
                {
                    line = line.Trim();
                    if (line.Length > 0)
                        Execute(line);
                }
            }
            finally
            {
                for (int i = applications.Count - 1; i >= 0; i--)
                    Report(() => applications[i].Terminate());
            }
        }

        /// <summary>Starts the assembly's extension applications (those its ExtensionApplication
        /// attributes name, else all its IExtensionApplication classes) and registers the commands of
        /// its CommandClass types (else of all its types).</summary>
        private static void Load(Assembly assembly)
        {
            Type[] types = assembly.GetTypes();
            Type[] applicationTypes = assembly.GetCustomAttributes(typeof(ExtensionApplicationAttribute), false)
                .Select(a => ((ExtensionApplicationAttribute)a).Type).ToArray();
            if (applicationTypes.Length == 0)
                applicationTypes = types.Where(t => typeof(IExtensionApplication).IsAssignableFrom(t) && t.IsClass && !t.IsAbstract).ToArray();
            foreach (Type type in applicationTypes)
            {
                IExtensionApplication application = (IExtensionApplication)Activator.CreateInstance(type);
                applications.Add(application);
                Report(application.Initialize);
            }

            Type[] commandTypes = assembly.GetCustomAttributes(typeof(CommandClassAttribute), false)
                .Select(a => ((CommandClassAttribute)a).Type).ToArray();
            foreach (Type type in commandTypes.Length > 0 ? commandTypes : types)
                RegisterCommands(type);
        }

        /// <summary>Registers each command under its global name and under GROUP.NAME.</summary>
        private static void RegisterCommands(Type type)
        {
            foreach (MethodInfo method in type.GetMethods(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static))
                foreach (CommandMethodAttribute command in method.GetCustomAttributes(typeof(CommandMethodAttribute), false))
                {
                    commands[command.GlobalName] = method;
                    commands[command.GroupName + "." + command.GlobalName] = method;
                }
        }

        /// <summary>Runs a command; instance commands share one object of their class per run.</summary>
        private static void Execute(string name)
        {
            output.WriteLine("Command: " + name);
            MethodInfo method;
            if (!commands.TryGetValue(name, out method))
            {
                output.WriteLine("Unknown command \"" + name + "\".");
                return;
            }
            object target = null;
            if (!method.IsStatic && !commandObjects.TryGetValue(method.DeclaringType, out target))
                commandObjects[method.DeclaringType] = target = Activator.CreateInstance(method.DeclaringType, true);
            Report(() => method.Invoke(target, null));
        }

        /// <summary>What the program shows when a plug-in throws: the error on the command line.</summary>
        private static void Report(Action action)
        {
            try
            {
                action();
            }
            catch (System.Exception e)
            {
                System.Exception error = e is TargetInvocationException && e.InnerException != null ? e.InnerException : e;
                output.WriteLine("; error: " + error.GetType().FullName + ": " + error.Message);
            }
        }

        /// <summary>Shows a prompt and reads its answer: the next input line, or null at the end.</summary>
        internal static string Ask(string prompt)
        {
            output.Write(prompt.TrimStart('\r', '\n', ' '));
            string line = input.ReadLine();
            output.WriteLine(line ?? "*Cancel*");
            return line;
        }

        internal static void Write(string text) { output.Write(text); }

        /// <summary>Shows what the program would show on screen (highlighting, tooltips).</summary>
        internal static void Show(string text) { output.WriteLine(text); }
    }
}
