/*
 * Defines a class-level attribute that lists the provider names a plugin class supports. It also
 * holds two sample classes and a console check that reads the attribute back by reflection and
 * prints one line per provider name.
 */
using System;

namespace Autodesk.Gis.Map.DataConnect.Plugins
{
    [Serializable]
    [AttributeUsage(AttributeTargets.Class, AllowMultiple = false)]
    public class DataConnectPluginAttribute : Attribute
    {
        public DataConnectPluginAttribute(string providerName)
        {
            // A single name is wrapped in a one-element array, so both constructors expose the
            // same shape.
            theProviderNames = new string[] {providerName};
        }

        public DataConnectPluginAttribute(string[] providerNames)
        {
            // The caller's array is stored as given, so later changes to it show through
            // ProviderNames.
            theProviderNames = providerNames;
        }

        protected string[] theProviderNames;
        public string[] ProviderNames
        {
            get
            {
                return theProviderNames;
            }
        }
    }

    [DataConnectPlugin("Autodesk.Oracle.3.0")]
    internal class TestAttributesClassSingle
    {
        public void OracleMethod() { }
    }

    [DataConnectPlugin(new string[] { "Autodesk.Oracle.3.0", "Autodesk.Oracle.3.1" })]
    internal class TestAttributesClassMultiple
    {
        public void OracleMethod() { }
    }

    internal class UnitTestDataConnectPluginAttributes
    {
        static void WriteProviders(Type aType)
        { 
            if (aType == null)
            { 
                return; 
            }
            foreach (Attribute attr in aType.GetCustomAttributes(true))
            {
                // Only an exact type match is printed, so a subclass of the attribute would be
                // skipped; a null type prints nothing.
                if (attr.GetType() == typeof(DataConnectPluginAttribute))
                {
                    string[] strArray = ((DataConnectPluginAttribute)attr).ProviderNames;
                    foreach (string str in strArray) 
                    { 
                        Console.WriteLine("Class {0} supports provider '{1}'.", aType.Name, str); 
                    }
                }
            }
        }

        static void Main(string[] args)
        {
            TestAttributesClassSingle tacs = new TestAttributesClassSingle();
            WriteProviders(tacs.GetType());

            TestAttributesClassMultiple tacm = new TestAttributesClassMultiple();
            WriteProviders(tacm.GetType());
        }
    }
}
