/*
 * Finds import/export handlers by reflection, either in every .dll in a folder or in one given
 * assembly, and pairs each assembly with the handler instances it yields. Both ScanForPlugIns
 * overloads pass type inspection to ScanAssemblyForPlugIns and keep an assembly only if it
 * produced at least one handler. Exceptions are caught at each level, so a failing file or type is
 * skipped and the scan goes on. FormatComparer orders ISvIoFormat objects by their Info text.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    internal class SvImportExportPlugin
    {
        private Assembly assembly;
        private ISvImportExportHandler[] instances;

        public Assembly Assembly
        {
            get { return this.assembly; }
        }

        public ISvImportExportHandler[] Instances
        {
            get { return this.instances; }
        }

        public SvImportExportPlugin(Assembly assembly, ISvImportExportHandler[] instances)
        {
            this.assembly = assembly;
            this.instances = instances;
        }

        //search for plugins inside given path
        public static SvImportExportPlugin[] ScanForPlugIns(string path)
        {
            ArrayList plugins = new ArrayList();

            try
            {
                if (Directory.Exists(path))
                {
                    // Only the top level of the folder is searched, with the *.dll pattern.
                    string[] files = Directory.GetFiles(path, "*.dll");

                    foreach (string file in files)
                    {
                        //load plugins
                        try
                        {
                            // Assembly.LoadFrom throws for files it cannot load as assemblies; the
                            // inner catch skips just that file so the rest of the folder is still
                            // scanned.
                            Assembly assembly = Assembly.LoadFrom(file);

                            if (assembly != null)
                            {
                                ISvImportExportHandler[] handlers =
                                    ScanAssemblyForPlugIns(assembly);

                                //if handlers were found in this assembly
                                if (handlers != null && handlers.Length != 0)
                                    plugins.Add(new SvImportExportPlugin(assembly, handlers));
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
            }
            catch (Exception)
            {
            }

            // Returns null, not an empty array, when nothing was found or the folder does not
            // exist, so callers must check for null.
            return plugins.Count == 0 ? null : (SvImportExportPlugin[])
                plugins.ToArray(typeof(SvImportExportPlugin));
        }

        //search for plugins in a given assembly
        public static SvImportExportPlugin[] ScanForPlugIns(Assembly assembly)
        {
            ArrayList plugins = new ArrayList();

            try
            {
                if (assembly != null)
                {
                    ISvImportExportHandler[] handlers =
                                ScanAssemblyForPlugIns(assembly);

                    //if handlers were found in this assembly
                    if (handlers != null && handlers.Length != 0)
                        plugins.Add(new SvImportExportPlugin(assembly, handlers));
                }
            }
            catch (Exception)
            {
            }

            // Same null-for-nothing rule as the folder overload, which also covers a null
            // assembly.
            return plugins.Count == 0 ? null : (SvImportExportPlugin[])
                plugins.ToArray(typeof(SvImportExportPlugin)); 
        }

        //scan for each object inside the given assembly
        public static ISvImportExportHandler[] ScanAssemblyForPlugIns(
            Assembly assembly)
        {
            ArrayList instances = new ArrayList();

            // GetTypes can throw when some types fail to load; that exception leaves this method,
            // and each ScanForPlugIns overload catches it and treats the assembly as having no
            // handlers.
            Type[] types = assembly.GetTypes();

            foreach (Type type in types)
            {
                // Only public, non-abstract types qualify; interfaces carry the Abstract attribute
                // in metadata, so they are left out too.
                if (type.IsPublic &&
                    (type.Attributes & TypeAttributes.Abstract) != TypeAttributes.Abstract)
                {
                    // The interface is matched by name, ignoring case, rather than by type
                    // identity; the 'as' cast below then drops any instance that is not actually
                    // an ISvImportExportHandler.
                    if (type.GetInterface(typeof(ISvImportExportHandler).Name, true)
                        != null)
                    {
                        try
                        {
                            // GetConstructor with EmptyTypes finds only a public parameterless
                            // constructor, so other types are skipped; a constructor that throws
                            // is caught and only that type is lost.
                            ConstructorInfo ci =
                                type.GetConstructor(System.Type.EmptyTypes);
                            if (ci != null)
                            {
                                ISvImportExportHandler instance = ci.Invoke(
                                    null) as ISvImportExportHandler;
                                if (instance != null)
                                    instances.Add(instance);
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
            }

            return instances.Count == 0 ? null : (ISvImportExportHandler[])
                instances.ToArray(typeof(ISvImportExportHandler));
        }
    }

    //compare two ISvIoFormat objects using case insensitive string comparison
    internal class FormatComparer : IComparer
    {
        public int Compare(object x, object y)
        {
            string xInfo = (x as ISvIoFormat).Info;
            string yInfo = (y as ISvIoFormat).Info;
            // The arguments are passed as (y, x), so sorting with this comparer gives descending
            // order by Info, ignoring case.
            return new System.Collections.CaseInsensitiveComparer().Compare(yInfo, xInfo);
        }
    }
}
