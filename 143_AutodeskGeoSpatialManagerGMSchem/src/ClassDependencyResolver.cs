/*
 * Detects circular references among feature classes in a data store. Every class is numbered by
 * walking the schemas and then their classes in order, and a square boolean matrix records which
 * class refers to which through its base class, object properties and association properties. The
 * shared SchemaDependencyResolver turns that matrix into groups of class indices, and any group
 * with more than one member counts as circular. GetCircularDependency maps those groups back to
 * qualified names, while IsCircularDependency only answers whether such a group exists.
 */
using System;
using System.Collections.Generic;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    class ClassDependencyResolver
    {
        /// <summary>
        /// Created lazily by Instance; the private constructor leaves Instance as the only way to
        /// get an object.
        /// </summary>
        static ClassDependencyResolver _resolver = null;

        public static ClassDependencyResolver Instance()
        {
            if (_resolver == null)
            {
                // Create the singleton
                _resolver = new ClassDependencyResolver();
            }
            return _resolver;
        }

        /// <summary>
        /// Appends one list of "schema.class" names to dependants for each group of two or more
        /// classes. The caller supplies the list, and entries already in it are kept.
        /// </summary>
        public void GetCircularDependency(DataStore store, List<List<string>> dependants)
        {
            // class index: 
            Dictionary<int, string> indexIndicator = new Dictionary<int, string>();
            int count = 0;
            foreach (Item schema in store.Children)
            {
                foreach (Item clazz in schema.Children)
                {
                    // This numbering must match BuildClassDependency exactly. Both walk
                    // store.Children and then each schema's children in the same order, so index i
                    // here names row and column i of the matrix.
                    indexIndicator[count++] = schema.Name + "." + clazz.Name;
                }
            }
            SchemaDependencyResolver resolver = SchemaDependencyResolver.Instance();

            bool[,] classDependency = this.BuildClassDependency(store);

            // Each inner list holds matrix indices grouped by the traversal; groups with a single
            // index are dropped below.
            List<List<int>> subdependants = resolver.ReverseDFSTraverse(classDependency);
            foreach (List<int> depandant in subdependants)
            {
                if (depandant.Count > 1) // One element list, no dependant
                {
                    List<string> dependantInClass = new List<string>();
                    foreach (int i in depandant)
                    {
                        dependantInClass.Add(indexIndicator[i]);
                    }
                    dependants.Add(dependantInClass);
                }
            }
        }

        /// <summary>
        /// Runs the same traversal as GetCircularDependency, but it stops at the first group with
        /// more than one class instead of collecting names.
        /// </summary>
        public bool IsCircularDependency(DataStore store)
        {
            SchemaDependencyResolver resolver = SchemaDependencyResolver.Instance();

            bool[,] classDependency = this.BuildClassDependency(store);

            List<List<int>> dependants = resolver.ReverseDFSTraverse(classDependency);
            foreach (List<int> depandant in dependants)
            {
                if (depandant.Count > 1) // One element list, no depandant
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Sets matrix[a, b] to true when class a refers to class b. For example, if schema S holds
        /// classes A (index 0) and B (index 1) and A's base class is "S.B", entry [0, 1] is set.
        /// </summary>
        private bool[,] BuildClassDependency(DataStore datastore)
        {
            // class index: 
            int classCount = 0;
            Dictionary<String, int> classIndicies = new Dictionary<String, int>();
            foreach (Item schema in datastore.Children)
            {
                foreach (Item clazz in schema.Children)
                {
                    // Keys are the schema name, then ".", then the class name. A later class with
                    // the same key overwrites the index stored for an earlier one.
                    classIndicies[schema.Name + "." + clazz.Name] = classCount++;
                }
            }

            bool[,] classDependency = new bool[classCount, classCount];
            foreach (Item schema in datastore.Children)
            {
                foreach (Item clazz in schema.Children)
                {
                    // The casts require every schema child to be a FeatureClass and every class
                    // child to be a Property; any other type throws InvalidCastException.
                    FeatureClass currentClass = (FeatureClass)clazz;
                    // BaseClass and ObjectClass are used as lookup keys directly, so they must
                    // already be in qualified "schema.class" form. A name that is not in the index
                    // throws KeyNotFoundException.
                    if (!currentClass.BaseClass.Equals(""))
                    {
                        classDependency[classIndicies[currentClass.Parent.Name + "." + currentClass.Name], classIndicies[currentClass.BaseClass]] = true;
                    }

                    foreach (Item prop in clazz.Children)
                    {
                        Property currentProp = (Property)prop;
                        if (currentProp.PropertyType == OSGeo.FDO.Schema.PropertyType.PropertyType_ObjectProperty)
                        {
                            // build object reference relationship
                            if (!currentProp.ObjectClass.Equals(""))
                            {
                                classDependency[classIndicies[currentClass.Parent.Name + "." + currentClass.Name], classIndicies[currentProp.ObjectClass]] = true;
                            }
                        }
                        if (currentProp.PropertyType == OSGeo.FDO.Schema.PropertyType.PropertyType_AssociationProperty)
                        {
                            // Unlike BaseClass, AssociatedClass is qualified with the owning
                            // class's schema name, so association targets are looked up in the
                            // same schema.
                            if (!currentProp.AssociatedClass.Equals(""))
                            {
                                // a Property can have only 1 association property
                                classDependency[classIndicies[currentClass.Parent.Name + "." + currentClass.Name], classIndicies[currentClass.Parent.Name + "." + currentProp.AssociatedClass]] = true;
                            }
                        }
                    }
                }
            }
            return classDependency;
        }

        private ClassDependencyResolver()
        {
        }
    }

}
