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
    public static partial class Host
    {
        private static TextReader input = TextReader.Null;
        private static TextWriter output = TextWriter.Null;
        private static readonly Dictionary<string, MethodInfo> commands = new Dictionary<string, MethodInfo>(StringComparer.OrdinalIgnoreCase);
        private static readonly Dictionary<Type, object> commandObjects = new Dictionary<Type, object>();
        private static readonly List<IExtensionApplication> applications = new List<IExtensionApplication>();
        private static readonly List<Assembly> plugins = new List<Assembly>();

        /// <summary>A type of a loaded assembly by its full name, of any visibility.</summary>
        internal static Type FindType(string fullName)
        {
            Type type = plugins.Select(a => a.GetType(fullName, false)).FirstOrDefault(t => t != null);
            if (type == null)
                throw new ArgumentException("No loaded type " + fullName);
            return type;
        }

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
            Host.input = commandLine = new CommandLine(input);
            Host.output = output;
            commands.Clear();
            lispFunctions.Clear();
            commandObjects.Clear();
            applications.Clear();
            plugins.Clear();
            HostApplicationServices.Current = new CadHostServices();
            ComponentManager.InfoCenterToolBar = new InfoToolbar();
            Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet = new Autodesk.AutoCAD.Ribbon.RibbonPaletteSet();
            RegisterCommands(typeof(HostCommands));
            foreach (string addOn in AddOns)
                LoadAddOn(addOn);
            CreateUserProfile();
            Database database = new Database(true, false);
            Application.DocumentManager = new DocumentCollection(new Document(database));
            HostApplicationServices.WorkingDatabase = database;

            foreach (string path in pluginPaths)
                Report(() => Load(Assembly.LoadFrom(Path.GetFullPath(path))));
            hostThread = System.Threading.Thread.CurrentThread;
            if (HasDisplay)
                System.Windows.Forms.Application.Idle += EnableForms;
            System.Windows.Forms.Application.ThreadException += Report;
            try
            {
                string line;
                while ((line = commandLine.NextCommand() ?? WaitForOpenForms()) != null)
                {
                    line = line.Trim();
                    if (line.Length > 0)
                        Execute(line);
                }
            }
            finally
            {
                if (HasDisplay)
                    System.Windows.Forms.Application.Idle -= EnableForms;
                System.Windows.Forms.Application.ThreadException -= Report;
                for (int i = applications.Count - 1; i >= 0; i--)
                    Report(() => applications[i].Terminate());
            }
        }

        /// <summary>
        /// As the program does on its first start for a user: the user's profiles key under the
        /// product key, whose default value names the current profile.
        /// </summary>
        private static void CreateUserProfile()
        {
            using (Microsoft.Win32.RegistryKey profiles = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(HostApplicationServices.Current.RegistryProductRootKey + "\\Profiles"))
            {
                if (profiles.GetValue(null) == null)
                    profiles.SetValue(null, (string)SystemObjects.Variables["CPROFILE"].Value);
            }
        }

        /// <summary>The add-ons the program loads itself, before any drawing opens, when their
        /// assemblies lie beside the host: the civil add-on and the architecture add-on stand-ins.</summary>
        private static readonly string[] AddOns = { "CivilHost", "AecHost", "MapHost" };

        private static void LoadAddOn(string name)
        {
            Assembly assembly;
            try
            {
                assembly = Assembly.Load(name);
            }
            catch (FileNotFoundException)
            {
                return;
            }
            Report(() => Load(assembly));
        }

        /// <summary>Starts the assembly's extension applications (those its ExtensionApplication
        /// attributes name, else all its IExtensionApplication classes) and registers the commands of
        /// its CommandClass types (else of all its types).</summary>
        private static void Load(Assembly assembly)
        {
            plugins.Add(assembly);
            Type[] types;
            try
            {
                types = assembly.GetTypes();
            }
            catch (ReflectionTypeLoadException e)
            {
                // Types built on libraries this machine lacks (WPF under Mono) cannot load; the
                // plug-in's other classes and commands still do.
                types = e.Types.Where(t => t != null).ToArray();
            }
            Type[] applicationTypes = assembly.GetCustomAttributes(typeof(ExtensionApplicationAttribute), false)
                .Select(a => ((ExtensionApplicationAttribute)a).Type).ToArray();
            if (applicationTypes.Length == 0)
                applicationTypes = types.Where(t => t.IsClass && !t.IsAbstract && t.GetInterfaces().Contains(typeof(IExtensionApplication))).ToArray();
            // One that cannot be made or started (its fields name a library this machine lacks) is
            // reported; the plug-in's commands are registered all the same.
            foreach (Type type in applicationTypes)
                Report(() =>
                {
                    IExtensionApplication application = (IExtensionApplication)Activator.CreateInstance(type);
                    applications.Add(application);
                    application.Initialize();
                });

            Type[] commandTypes = assembly.GetCustomAttributes(typeof(CommandClassAttribute), false)
                .Select(a => ((CommandClassAttribute)a).Type).ToArray();
            foreach (Type type in commandTypes.Length > 0 ? commandTypes : types)
            {
                try
                {
                    RegisterCommands(type);
                }
                catch (System.Exception e) when (e is FileNotFoundException || e is TypeLoadException)
                {
                    // A class whose methods name types of a missing library has no commands to offer.
                }
            }
        }

        /// <summary>Registers each command under its global name and under GROUP.NAME.</summary>
        private static void RegisterCommands(Type type)
        {
            foreach (MethodInfo method in type.GetMethods(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static))
            {
                RegisterLispFunctions(method);
                foreach (CommandMethodAttribute command in method.GetCustomAttributes(typeof(CommandMethodAttribute), false))
                {
                    commands[command.GlobalName] = method;
                    if (!string.IsNullOrEmpty(command.GroupName))
                        commands[command.GroupName + "." + command.GlobalName] = method;
                }
            }
        }

        /// <summary>Runs a command; instance commands share one object of their class per run.</summary>
        private static void Execute(string name)
        {
            if (name.StartsWith("("))
            {
                EvaluateLisp(name);
                return;
            }
            output.WriteLine("Command: " + name);
            MethodInfo method;
            // The global-name prefix "_" and the built-in prefix "." name the same command.
            if (!commands.TryGetValue(name.TrimStart('_', '.'), out method))
            {
                output.WriteLine("Unknown command \"" + name + "\".");
                return;
            }
            object target = null;
            if (!method.IsStatic && !commandObjects.TryGetValue(method.DeclaringType, out target))
                commandObjects[method.DeclaringType] = target = Activator.CreateInstance(method.DeclaringType, true);
            CommandInProgress = name;
            try { Report(() => method.Invoke(target, null)); }
            finally { CommandInProgress = ""; }
        }

        /// <summary>Windows the plug-ins left open (palettes, modeless forms) stay up, working,
        /// until the user closes them. Without a display (no X server under Mono) no form can be open.</summary>
        internal static bool HasDisplay
        {
            get { return Type.GetType("Mono.Runtime") == null || !string.IsNullOrEmpty(Environment.GetEnvironmentVariable("DISPLAY")); }
        }

        /// <summary>As on Windows, the latest modal dialog on screen and the forms opened after it
        /// take input: Mono leaves the other forms disabled when a modal dialog ends by hiding itself.</summary>
        private static void EnableForms(object sender, EventArgs e)
        {
            // Mono raises Idle on every thread's message loop: only the host's thread looks at its forms.
            if (System.Threading.Thread.CurrentThread != hostThread)
                return;
            List<System.Windows.Forms.Form> open = System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().Where(f => f.Visible).ToList();
            int top = open.FindLastIndex(f => f.Modal);
            foreach (System.Windows.Forms.Form form in open.Skip(Math.Max(0, top)).Where(f => !f.Enabled))
                form.Enabled = true;
        }

        private static System.Threading.Thread hostThread;

        /// <summary>After the end of input: the next line a window sends to the command line, or null once no
        /// window is open.</summary>
        private static string WaitForOpenForms()
        {
            Func<bool> open = () => System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().Any(f => f.Visible);
            if (HasDisplay && commandLine.Sent.Count == 0 && open())
            {
                System.Windows.Forms.ApplicationContext context = new System.Windows.Forms.ApplicationContext();
                // Forms of every thread count (a progress window on a thread of its own). A modal dialog's loop,
                // which ExitThread would end as well, is left to finish before a sent line runs.
                EventHandler check = (sender, e) =>
                {
                    if (!open() || commandLine.Sent.Count > 0 && !System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().Any(f => f.Visible && f.Modal))
                        context.ExitThread();
                };
                using (System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 })
                {
                    timer.Tick += check;
                    timer.Start();
                    System.Windows.Forms.Application.Run(context);
                }
            }
            string line = commandLine.Sent.Count > 0 ? commandLine.Sent.Dequeue() : null;
            commandLine.Feeding = commandLine.Sent.Count;
            return line;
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
                Report(e);
            }
        }

        /// <summary>As Report, for what a plug-in throws in a window's event (a click): the windows stay open and take
        /// the next click (Mono lets the pointer go from a control only after its mouse handler has ended).</summary>
        private static void Report(object sender, System.Threading.ThreadExceptionEventArgs e)
        {
            Report(e.Exception);
            var controls = new Stack<System.Windows.Forms.Control>(System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Control>());
            while (controls.Count > 0)
            {
                System.Windows.Forms.Control control = controls.Pop();
                if (control.Capture)
                    control.Capture = false;
                foreach (System.Windows.Forms.Control child in control.Controls)
                    controls.Push(child);
            }
        }

        private static void Report(System.Exception e)
        {
            System.Exception error = e is TargetInvocationException && e.InnerException != null ? e.InnerException : e;
            output.WriteLine("; error: " + error.GetType().FullName + ": " + error.Message);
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
