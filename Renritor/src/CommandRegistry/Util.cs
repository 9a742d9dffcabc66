/*
 * Finds the methods of a type that carry TBCommandAttribute and looks captions up in an assembly's
 * embedded .resources files; the two classes share no state.
 */
using System.Collections.Generic;
using System.Reflection;
using System.Resources;

namespace Renritor.CommandRegistry.API.Util
{
    /// <summary>Finds the [TBCommand] methods of a commands type (public or not).</summary>
    public static class CommandFinder
    {
        public static IEnumerable<KeyValuePair<MethodInfo, TBCommandAttribute>> Find(System.Type type)
        {
            // Only instance methods are searched, so a static method is never yielded even with
            // the attribute; results come lazily as the caller enumerates.
            foreach (MethodInfo method in type.GetMethods(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic))
            {
                TBCommandAttribute attribute = (TBCommandAttribute)System.Attribute.GetCustomAttribute(method, typeof(TBCommandAttribute));
                if (attribute != null)
                    yield return new KeyValuePair<MethodInfo, TBCommandAttribute>(method, attribute);
            }
        }
    }

    /// <summary>Looks a command's caption up by its resource key in the resources of the command's assembly.</summary>
    public static class CommandResources
    {
        public static string GetCaption(Assembly assembly, string key)
        {
            foreach (string name in assembly.GetManifestResourceNames())
            {
                if (!name.EndsWith(".resources"))
                    continue;
                // Strips the .resources suffix to get the base name ResourceManager expects, e.g.
                // "Renritor.Strings.resources" becomes "Renritor.Strings"; the first resource set
                // holding the key wins, else null.
                string text = new ResourceManager(name.Substring(0, name.Length - ".resources".Length), assembly).GetString(key);
                if (text != null)
                    return text;
            }
            return null;
        }
    }
}
