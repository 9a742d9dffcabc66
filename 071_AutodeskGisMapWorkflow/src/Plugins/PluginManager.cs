/*
 * Finds plug-in types by loading each top-level .dll of a folder and filtering each assembly's
 * public types by a criteria mask and a target type. LoadPlugins reads the folder from the static
 * TrustPath and returns the matching types. GetAssemblies takes the folder as an argument and
 * returns the assemblies that hold at least one match. Both go through ResolveFolder,
 * LoadAssemblies and MatchingTypes in that order, and a null, empty or missing folder gives an
 * empty array.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace Autodesk.Gis.Plugins
{
    /// <summary>
    /// How far a plug-in folder is trusted. The types are loaded into the caller's domain either way.
    /// </summary>
    public enum PluginTrustLevel
    {
        Partial,
        FullTrust
    }

    /// <summary>
    /// Which types of a plug-in assembly are taken, as flags.
    /// </summary>
    [Flags]
    public enum PluginCriteria
    {
        /// <summary>Public types.</summary>
        Public = 1,
        /// <summary>Concrete classes derived from the given type.</summary>
        AddIn = 2,
        /// <summary>Concrete classes implementing the given interface.</summary>
        Interface = 4,
        /// <summary>Concrete types assignable to the given type.</summary>
        CustomType = 8
    }

    /// <summary>
    /// Finds plug-in types in the assemblies of a folder (TrustPath, relative to the folder of the
    /// program's assemblies) and creates them.
    /// </summary>
    public static class PluginManager
    {
        public static string TrustPath { get; set; }

        public static Type[] LoadPlugins(PluginTrustLevel trustLevel, PluginCriteria criteria, Type type)
        {
            List<Type> types = new List<Type>();
            foreach (Assembly assembly in LoadAssemblies(ResolveFolder(TrustPath)))
            {
                types.AddRange(MatchingTypes(assembly, criteria, type));
            }
            return types.ToArray();
        }

        public static Assembly[] GetAssemblies(string path, PluginCriteria criteria, Type type)
        {
            List<Assembly> assemblies = new List<Assembly>();
            foreach (Assembly assembly in LoadAssemblies(ResolveFolder(path)))
            {
                if (MatchingTypes(assembly, criteria, type).Count > 0)
                    assemblies.Add(assembly);
            }
            return assemblies.ToArray();
        }

        public static object CreateInstance(Type type, params object[] args)
        {
            // Activator picks the public constructor whose parameters fit args; with no args the
            // type needs a public parameterless constructor.
            return Activator.CreateInstance(type, args);
        }

        private static string ResolveFolder(string path)
        {
            if (string.IsNullOrEmpty(path))
                return null;
            // Backslashes become the platform separator, so a setting written with backslashes
            // also resolves where the separator differs.
            path = path.Replace('\\', Path.DirectorySeparatorChar);
            if (Path.IsPathRooted(path))
                return path;
            // A relative path such as "Plugins" resolves beside the assembly that holds
            // PluginManager, not against the current directory.
            return Path.Combine(Path.GetDirectoryName(typeof(PluginManager).Assembly.Location), path);
        }

        private static List<Assembly> LoadAssemblies(string folder)
        {
            List<Assembly> assemblies = new List<Assembly>();
            if (folder == null || !Directory.Exists(folder))
                return assemblies;
            foreach (string file in Directory.GetFiles(folder, "*.dll"))
            {
                // A file that is not a .NET assembly throws BadImageFormatException and is
                // skipped; any other load failure reaches the caller.
                try
                {
                    assemblies.Add(Assembly.LoadFrom(file));
                }
                catch (BadImageFormatException) { }
            }
            return assemblies;
        }

        private static List<Type> MatchingTypes(Assembly assembly, PluginCriteria criteria, Type type)
        {
            List<Type> types = new List<Type>();
            Type[] candidates;
            // When some types cannot be loaded, the exception still carries the ones that could,
            // with nulls in place of the rest, which the loop skips.
            try
            {
                candidates = assembly.GetTypes();
            }
            catch (ReflectionTypeLoadException e)
            {
                candidates = e.Types;
            }
            foreach (Type candidate in candidates)
            {
                // IsPublic is false for nested types, so only top-level public types are
                // candidates.
                if (candidate == null || !candidate.IsPublic)
                    continue;
                bool concrete = candidate.IsClass && !candidate.IsAbstract;
                bool assignable = type == null || type.IsAssignableFrom(candidate);
                // AddIn needs a class as the target type and Interface needs an interface;
                // CustomType takes either. The last branch applies only when criteria is exactly
                // Public, and it also takes interfaces, structs and abstract types. Example: AddIn
                // | Public with an interface type takes nothing, because AddIn rejects interfaces
                // and the mask is no longer exactly Public.
                if (((criteria & PluginCriteria.AddIn) != 0 && concrete && assignable && !type.IsInterface)
                    || ((criteria & PluginCriteria.Interface) != 0 && concrete && assignable && type.IsInterface)
                    || ((criteria & PluginCriteria.CustomType) != 0 && concrete && assignable)
                    || (criteria == PluginCriteria.Public && assignable))
                {
                    types.Add(candidate);
                }
            }
            return types;
        }
    }
}
