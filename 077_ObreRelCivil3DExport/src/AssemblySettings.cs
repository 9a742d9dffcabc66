/*
 * Loads a key/value table for an assembly from an XML file named after its code base plus
 * ".config", taking the first assemblySettings element and parsing it with the standard dictionary
 * section handler. The indexer reads the stored table and returns an empty string whenever the
 * file, section or key is missing or the value is not a string.
 */
using System.Collections;
using System.Collections.Generic;

using System.Reflection;
using System.Xml;
using System.Configuration;

public class AssemblySettings
{
    private IDictionary settings = null;

    /// <summary>
    /// NoInlining keeps this constructor in its own stack frame, so GetCallingAssembly reports the
    /// caller's assembly and not this one.
    /// </summary>
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public AssemblySettings() :
        this(Assembly.GetCallingAssembly())
    {
    }

    public AssemblySettings(Assembly asm)
    {
        this.settings = GetConfig(asm);
    }

    public string this[string key]
    {
        get
        {
            string value = null;

            if (this.settings != null)
            {
                value = this.settings[key] as string;
            }

            return value ?? "";
        }
    }

    public void Reload()
    {
        this.settings = GetConfig(Assembly.GetCallingAssembly());
    }

    public void Reload(Assembly asm)
    {
        this.settings = GetConfig(asm);
    }

    public static IDictionary GetConfig()
    {
        return GetConfig(Assembly.GetCallingAssembly());
    }

    public static IDictionary GetConfig(Assembly asm)
    {
        // Get the current config file path
        //
        try
        {
            string configPath = asm.CodeBase + ".config";

            XmlDocument doc = new XmlDocument();
            using (XmlTextReader reader = new XmlTextReader(configPath))
            {
                // A null resolver keeps the load from fetching external DTDs or entities.
                reader.XmlResolver = null;
                doc.Load(reader);
            }

            XmlNodeList nodes = doc.GetElementsByTagName("assemblySettings");

            foreach (XmlNode node in nodes)
            {
                if (node.LocalName == "assemblySettings")
                {
                    DictionarySectionHandler handler = new DictionarySectionHandler();
                    IDictionary dict = (IDictionary)handler.Create(null, null, node);
                    return dict;
                }
            }
        }
        catch
        {
        }

        // Any load or parse failure, or a file with no matching element, ends here.
        return null;
    }
}
