/*
 * Holds five descriptive strings for one activity: name, qualified name, group, provider and
 * assembly. Each sits in a private field behind a plain get/set property with no checks, so any of
 * them stays null until it is set.
 */
namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    class ActivityInfo
    {
        private string name;

        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        private string qualifiedName;

        public string QualifiedName
        {
            get { return qualifiedName; }
            set { qualifiedName = value; }
        }

        private string group;

        public string Group
        {
            get { return group; }
            set { group = value; }
        }

        private string provider;

        public string Provider
        {
            get { return provider; }
            set { provider = value; }
        }

        private string assembly;

        public string Assembly
        {
            get { return assembly; }
            set { assembly = value; }
        }

    }
}
