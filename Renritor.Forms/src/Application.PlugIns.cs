using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;

namespace Renritor.Forms
{
    /// <summary>An application plug-in is told when the application loads, after every plug-in was told it is about to.</summary>
    public abstract partial class ApplicationPlugIn
    {
        public virtual void OnLoad(object sender, EventArgs e)
        {
        }
    }

    /// <summary>
    /// The application's plug-ins: every non-abstract <see cref="ApplicationPlugIn"/> of the assemblies in the
    /// application's bin folder (those that build on this one), loaded when the session signs in.
    /// </summary>
    public partial class Application
    {
        private readonly List<ApplicationPlugIn> applicationPlugIns = new List<ApplicationPlugIn>();

        public IList<ApplicationPlugIn> ApplicationPlugIns
        {
            get { return applicationPlugIns.AsReadOnly(); }
        }

        public void LoadApplicationPlugIns()
        {
            if (applicationPlugIns.Count > 0)
                return;
            string formsName = typeof(ApplicationPlugIn).Assembly.GetName().Name;
            foreach (string file in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll"))
            {
                Assembly assembly;
                try
                {
                    AssemblyName name = AssemblyName.GetAssemblyName(file);
                    assembly = Assembly.Load(name);
                    if (!assembly.GetReferencedAssemblies().Any(reference => reference.Name == formsName))
                        continue;
                }
                catch (System.Exception e)
                {
                    logger.Debug("Not a plug-in assembly: " + file, e);
                    continue;
                }
                foreach (Type type in assembly.GetExportedTypes())
                {
                    if (type.IsSubclassOf(typeof(ApplicationPlugIn)) && !type.IsAbstract)
                    {
                        ApplicationPlugIn plugIn = (ApplicationPlugIn)Activator.CreateInstance(type);
                        plugIn.Application = this;
                        applicationPlugIns.Add(plugIn);
                    }
                }
            }
            foreach (ApplicationPlugIn plugIn in applicationPlugIns)
                plugIn.OnPreLoad(this, EventArgs.Empty);
            foreach (ApplicationPlugIn plugIn in applicationPlugIns)
                plugIn.OnLoad(this, EventArgs.Empty);
        }
    }
}
