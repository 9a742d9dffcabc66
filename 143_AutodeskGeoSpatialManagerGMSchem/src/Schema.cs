/*
 * Wraps an FDO FeatureSchema as a tree item whose children are FeatureClass items; each schema
 * keeps its own command stack and an optional physical schema mapping. The explicit FeatureSchema
 * conversion first brings the wrapped schema's name, description and class list in line with the
 * child items whenever anything below is marked modified, so callers get an up-to-date FDO object.
 * The static helpers walk a data store's schema, class and property items by name to find or
 * rewrite references after a schema, class or property is renamed or deleted. The Get...Dependants
 * methods only list the affected items as dotted names, while the ...Cascade methods change those
 * items and set IsModified.
 */
using System;
using System.Collections.Generic;
using System.Text;

//FDO 3.3 
using OSGeo.FDO;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.DataStore;
using OSGeo.FDO.Data;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Filter;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Common;
using OSGeo.FDO.Common.Xml;

using OSGeo.FDO.Providers;
using OSGeo.FDO.Providers.Rdbms.Override;
using System.Xml.Serialization;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// The class represents schema.
    /// One schema have many spatial tables(feature class)
    /// you can create a class or delete a class.
    /// It is a container of feature class.
    /// The class contains data feature class. (wrapping whole FeatureSchema object)
    /// It support to delete itself and cascade drops related feature classes and datastores.
    /// </summary>
    public class Schema : Item
    {
        /// <summary>
        /// maximum length of a schema name
        /// </summary>
        public const int MAX_NAME = 30;
        /// <summary>
        /// wrapped fdo feature schema
        /// </summary>
        private FeatureSchema _schema;
        /// <summary>
        /// physical schema mapping
        /// </summary>
        private OvPhysicalSchemaMapping _ovPhysicalMapping;
        /// <summary>
        /// command stack
        /// </summary>
        private CommandStack m_commandstack;
        /// <summary>
        /// validate name, also checks the maximum length
        /// </summary>
        /// <param name="input"></param>
        /// <returns></returns>
        public override NameValidatingError ValidateName(string input)
        {
            // Base validation errors take priority; only a name that passes them is checked for
            // length. The length is measured after trimming, so "  Parcels  " counts as 7
            // characters, while a 31-character name returns ErrTooLong.
            NameValidatingError error = base.ValidateName(input);
            if (error == NameValidatingError.ErrNone && input.Trim().Length > MAX_NAME)
            {
                return NameValidatingError.ErrTooLong;
            }
            return error;
        }
        /// <summary>
        /// create tree nodes
        /// </summary>
        /// <returns></returns>
        public override ItemTreeNode CreateTreeNode()
        {
            return new SchemaNode(this);
        }
        /// <summary>
        /// constructor for new Schema (called by AddEmptySchemaCommand)
        /// </summary>
        /// <param name="name"></param>
        /// <param name="desc"></param>
        public Schema(Item parent, string name, string desc, bool isCreated)
            : base(parent, name, desc, isCreated)
        {
            // A brand-new schema gets an empty FDO schema built from the name and description; no
            // physical mapping is set, so OvPhysicalMapping stays null for it.
            this._schema = new OSGeo.FDO.Schema.FeatureSchema(name, desc);
            this.m_commandstack = new CommandStack();
        }
        /// <summary>
        /// Constructor (also called by connection service and import)
        /// </summary>
        /// <param name="fdoname">name got from connection service</param>
        /// <param name="fdodesc">description from connection service</param>
        /// <param name="value">If loaded from xml, false, else true</param>
        public Schema(Item parent, FeatureSchema schema, OvPhysicalSchemaMapping ovPhysicalMapping, bool isCreated)
            : base(parent, schema.Name, schema.Description, isCreated)
        {
            //check type 
            _schema = schema;
            // The caller's FDO schema object is stored by reference, so changes made through this
            // item show up in that same object.
            _ovPhysicalMapping = ovPhysicalMapping;

            //stack
            m_commandstack = new CommandStack();

            //phsical mapping property;
            OvClassDefinition phclass;
             
            //generate Physical Mapping Property
            foreach (ClassDefinition clsdef in schema.Classes)
            {
                // Each FDO class is paired with its physical override, looked up by class name in
                // the mapping. A FeatureClass item is then built with this schema as its parent;
                // the new object is not stored here.
                phclass = PhysicalMappingUtil.GetOvClassDefintion(ovPhysicalMapping, clsdef.Name);                
                new FeatureClass(this, clsdef, phclass, isCreated);
            }
        }
        /// <summary>
        /// get name
        /// </summary>
        public override string Name
        {
            get
            {
                return base.Name;
            }
            set
            {
                // The old name is kept so references elsewhere in the data store can be rewritten
                // from it. No cascade runs when the schema has no parent or the name is unchanged.
                // Example: renaming "A" to "B" turns a base class "A.Road" in any schema into
                // "B.Road".
                string orgname = base.Name;
                base.Name = value;
                if (this.Parent != null && orgname != value)
                {
                    Schema.UpdateSchemaCascade(Parent, orgname, value);
                }
                    
            }
        }
        /// <summary>
        /// Detach from parent
        /// </summary>
        public override void Detach()
        {
            //detach from parent container
            Item parent = this.Parent;
            // Parent and name are read before base.Detach, so the cleanup below works from the
            // values the schema had while it was attached.
            string name = Name;
            // The name is passed to the data store's InternalClear only for a schema not yet
            // created in the store, and only when the parent is a DataStore.
            if (!IsCreated && parent != null && this.Parent is DataStore)
            {
                DataStore datastore = (DataStore)parent;
                datastore.InternalClear(name);                
            }
            base.Detach();
            if (parent != null)
            {
                // After detaching, base-class and object-class references into this schema are
                // cleared throughout the store.
                Schema.DeleteSchemaCascade(parent, name);
            }
        }
        /// <summary>
        /// used in interactive schema, see datastore detach.
        /// </summary>
        /// <param name="clsname"></param>
        public void InternalClear(string clsname)
        {
            // Removes only the first class definition with a matching name from the wrapped FDO
            // schema. The loop stops right after the removal, so enumeration does not continue
            // over the changed collection; no match leaves the schema unchanged.
            if (_schema != null)
            {
                foreach (ClassDefinition clsdef in _schema.Classes)
                {
                    if (clsdef.Name.Equals(clsname))
                    {
                        _schema.Classes.Remove(clsdef);
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// acceptor visitor
        /// </summary>
        /// <param name="visitor"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public override bool Accept(IVisitor visitor, OperatorMode mode, params object[] args)
        {
            // Double dispatch: the visitor's schema handler runs with this item; SaveVisitor, for
            // example, applies the schema through the parent data store's connection.
            return visitor.VisitSchema(this, mode, args);
        }
        /// <summary>
        /// update schema
        /// </summary>
        /// <param name="args"></param>
        public void Update(params object[] args)
        {
            string name = Name;
            // args[0] is the new name and args[1] the description. Assigning Name goes through the
            // setter, so a rename also rewrites references across the data store.
            Name = (string)args[0];
            Description = (string)args[1];
            IsModified = true;

            
        }
        /// <summary>
        /// update fdo feature schema depend on schema
        /// </summary>
        /// <param name="fdoschema"></param>
        /// <param name="schema"></param>
        public static void UpdateFeatureSchema(FeatureSchema fdoschema, Schema schema)         
        {
            // Syncs the FDO schema with the item tree in two passes. First, every child class
            // missing from the FDO collection is added. Then every FDO class with no matching
            // child has Delete called on it.
            fdoschema.Name = schema.Name;
            fdoschema.Description = schema.Description;            
            //update the added classes
            foreach (Item _item in schema.Children)
            {
                // Children must be FeatureClass items; the explicit conversion yields the
                // ClassDefinition that is compared and added.
                FeatureClass item = (FeatureClass)_item;
                ClassDefinition clsdef = (ClassDefinition)item;
                // Contains decides whether the class is already in the FDO collection, so a class
                // added to the tree since the last sync gets appended.
                if (!fdoschema.Classes.Contains(clsdef))
                    fdoschema.Classes.Add(clsdef);
            }
            //update the removed classes
            for (int i = 0; i < fdoschema.Classes.Count; i++) 
            {
                ClassDefinition findclsdef = null;
                foreach (Item _item in schema.Children)
                {
                    FeatureClass item = (FeatureClass)_item;
                    ClassDefinition clsdef = (ClassDefinition)item;
                    // An FDO class counts as kept only if some child converts to a ClassDefinition
                    // equal to it.
                    if (clsdef.Equals(fdoschema.Classes[i]))
                    {
                        findclsdef = clsdef;
                        break;
                    }
                }
                if (findclsdef == null)
                {
                    fdoschema.Classes[i].Delete();
                }
            }
            // Only this schema's own modified flag is cleared once the FDO schema has been synced.
            schema.IsModified = false;
        }
        public static explicit operator FeatureSchema(Schema schema)
        {
            // A null schema converts to null. The sync runs only when this schema or something
            // below it is marked modified, and the returned object is the wrapped instance itself
            // rather than a new one.
            if (schema == null) return null;
            if (schema.IsCascadModified)
            {
                Schema.UpdateFeatureSchema(schema._schema, schema);
            }
            return schema._schema;
        }
       
        /// <summary>
        /// Enumerate commands a schema supports
        /// In datastore has the schema, It likes to supports
        /// creating new feature class
        /// deleting schema
        /// changing name description of schema
        /// </summary>
        /// <returns></returns>
        public override string[] EnumerateCommands()
        {
            // Fixed command keys, offered for every schema whatever its state.
            return new string[] 
            { 
                "Class.New", "Schema.Delete", "Schema.Edit"
            };
        }

        public override CommandStack GetCommandStatck()
        {
            // Each schema owns its own stack; both constructors create it.
            return m_commandstack;
        }
        /// <summary>
        /// ov
        /// </summary>
        public OvPhysicalSchemaMapping OvPhysicalMapping
        {
            // Null for a schema made by the name-and-description constructor, which Clone also
            // uses.
            get { return _ovPhysicalMapping; }
            
        }

        public override string ChildTypeName
        {
            get 
            {
                // Localized default name offered for a new child feature class.
                return LocalizedStrings.GetString("Default.FeatureClassName");
            }
        }

        public static bool TestAndReplacePrefix(ref string input, string orgPrefix, string curPrefix)
        {
            // Replaces orgPrefix at the start of input with curPrefix. Example: input "A.Road"
            // with orgPrefix "A." and curPrefix "B." gives "B.Road" and returns true, while
            // "AB.Road" does not match and is left unchanged. An input shorter than the prefix
            // returns false.
            int size = orgPrefix.Length;
            if (input.Length >= size)
            {
                if (input.Substring(0, size).Equals(orgPrefix))
                {
                    input = curPrefix + input.Substring(size);
                    return true;
                }
            }
            return false;
        }

        public static void Split(string input, char delimiter, out string prefix, out string subfix)
        {
            // Splits at the first delimiter, but only when it is past position 0. "S.C.x" gives
            // "S" and "C.x", while ".C" or a string with no delimiter gives two empty strings.
            int pos = input.IndexOf(delimiter); 
            if (pos > 0)
            {
                prefix = input.Substring(0, pos);
                subfix = input.Substring(pos + 1);
            }
            else
            {
                prefix = "";
                subfix = "";
            }
        }

        public static bool IsCircularDependency(DataStore store)
        {
            // Delegates to the shared ClassDependencyResolver instance.
            ClassDependencyResolver resolver = ClassDependencyResolver.Instance();
            return resolver.IsCircularDependency(store);
        }

        public static List<string> GetSchemaDependants(Item datastore, string orgname)
        {
            List<string> out_clsset = new List<string>();
            // Children of datastore are treated as schemas, their children as FeatureClass items
            // and theirs as Property items; any other item type at those levels makes the casts
            // throw InvalidCastException.
            foreach (Item item in datastore.Children)
            {
                // The schema under test is skipped, so references inside it are not listed.
                if (item.Name.Equals(orgname))
                    continue;
                foreach (Item _child in item.Children)
                {
                    FeatureClass cls = (FeatureClass)_child;
                    // A match needs the reference to start with the schema name plus '.', so for
                    // "S" a base class "S.Parcel" matches while "ST.Parcel" does not. Base-class
                    // matches are listed as "schema.class" and object-property matches as
                    // "schema.class.property".
                    if (cls.BaseClass.IndexOf(orgname + '.') == 0)
                    {
                        out_clsset.Add(item.Name + '.' + cls.Name);
                    }
                    foreach (Item __prop in _child.Children)
                    {
                        Property prop = (Property)__prop;
                        if (prop.PropertyType == PropertyType.PropertyType_ObjectProperty &&
                            prop.ObjectClass.IndexOf(orgname + '.') == 0)
                        {
                            out_clsset.Add(item.Name + '.' + cls.Name + '.' + prop.Name);
                        }
                    }
                }
            }
            // An empty list means no class or object property in another schema refers to this
            // one.
            return out_clsset;
        }

        public static void DeleteSchemaCascade(Item datastore, string orgname)
        {
            // Unlike GetSchemaDependants, this scans every schema, including one still named
            // orgname.
            foreach (Item item in datastore.Children)
            {
                foreach (Item _child in item.Children)
                {
                    FeatureClass cls = (FeatureClass)_child;
                    // Same prefix test as GetSchemaDependants: the base class is cleared only when
                    // it starts with orgname plus '.'.
                    if (cls.BaseClass.IndexOf(orgname + '.') == 0)
                    {
                        cls.BaseClass = "";
                        cls.IsModified = true;
                    }
                    foreach (Item __prop in _child.Children)
                    {
                        Property prop = (Property)__prop;
                        if (prop.PropertyType == PropertyType.PropertyType_ObjectProperty &&
                            prop.ObjectClass.IndexOf(orgname + '.') == 0)
                        {
                            // The property's ObjectClass and its attribute collection's ClassName
                            // are both cleared, so the two stay consistent.
                            prop.ObjectClass = "";
                            ((ObjectPropertyAttributesCollection)prop.Properties).ClassName = "";
                            prop.IsModified = true;
                        }
                    }
                }
            }
            // datastore must be a DataStore here; it is marked modified even when no reference was
            // found.
            DataStore store = (DataStore)datastore;
            store.IsModified = true;
        }

        /// <summary>
        /// Renames the schema prefix in base-class and object-class references. The prefix is
        /// compared with the '.', so a reference to "AB.x" is kept when "A" is
        /// renamed.
        /// </summary>
        public static void UpdateSchemaCascade(Item datastore, string orgname, string curname)
        {
            foreach (Item item in datastore.Children)
            {
                foreach (Item _child in item.Children)
                {
                    FeatureClass cls = (FeatureClass)_child;
                    string prefix = cls.BaseClass;
                    // The '.' is appended to both names, so only the leading schema part is
                    // replaced: "A.Road" becomes "B.Road" when "A" is renamed to "B".
                    if (Schema.TestAndReplacePrefix(ref prefix, orgname + '.', curname + '.'))
                    {
                        cls.BaseClass = prefix;
                        cls.IsModified = true;
                    }

                    foreach (Item __prop in _child.Children)
                    {
                        Property prop = (Property)__prop;
                        // Only object properties carry a class reference here; other property
                        // types are left alone.
                        if (prop.PropertyType == PropertyType.PropertyType_ObjectProperty)
                        {
                            prefix = prop.ObjectClass;
                            if (Schema.TestAndReplacePrefix(ref prefix, orgname + '.', curname + '.'))
                            {
                                // ObjectClass and the attribute collection's ClassName receive the
                                // same new value.
                                prop.ObjectClass = prefix;
                                ((ObjectPropertyAttributesCollection)prop.Properties).ClassName = prefix;
                                prop.IsModified = true;
                            }
                        }
                    }
                }
            }
        }

        public static List<string> GetClassDependants(Item datastore, string schemaname, string orgname)
        {
            List<string> out_propset = new List<string>();
            // Fully qualified name used for base-class and object-class matches; "S" and "C" give
            // "S.C". These comparisons are exact, so "S.CX" is not a dependant.
            string s2ofclass = schemaname + '.' + orgname;
            foreach (Item item in datastore.Children)
            {
                foreach (Item _child in item.Children)
                {
                    // The class itself is skipped, so its own base class and properties are not
                    // reported.
                    if (item.Name.Equals(schemaname) && _child.Name.Equals(orgname))
                        continue;
                    FeatureClass cls = (FeatureClass)_child;
                    if (cls.BaseClass.Equals(s2ofclass))
                    {
                        out_propset.Add(item.Name + '.' + cls.Name);
                    }
                    foreach (Item __prop in _child.Children)
                    {
                        Property prop = (Property)__prop;
                        if (prop.PropertyType == PropertyType.PropertyType_ObjectProperty &&
                            prop.ObjectClass.Equals(s2ofclass))
                        {
                            out_propset.Add(item.Name + '.' + cls.Name + '.' + prop.Name);
                        }
                        // Association properties hold a bare class name, so they match only inside
                        // the same schema. The Contains check keeps a name from being listed
                        // twice.
                        if (prop.PropertyType == PropertyType.PropertyType_AssociationProperty &&
                            item.Name.Equals(schemaname) && prop.AssociatedClass.Equals(orgname))
                        {
                            string associationname = item.Name + '.' + cls.Name + '.' + prop.Name;
                            if (!out_propset.Contains(associationname))
                                out_propset.Add(associationname);
                        }
                    }
                }
            }
            // Entries are "schema.class" for base classes and "schema.class.property" for
            // properties.
            return out_propset;
        }

        /// <summary>
        /// Only references equal to the deleted class are cleared.
        /// For example, "S.C" becomes "", while "S.CX" is kept.
        /// </summary>
        public static void DeleteClassCascade(Item datastore, string schemaname, string orgname)
        {
            foreach (Item item in datastore.Children)
            {
                foreach (Item _child in item.Children)
                {
                    FeatureClass cls = (FeatureClass)_child;
                    string prefix = cls.BaseClass;
                    if (prefix.Equals(schemaname + '.' + orgname) && Schema.TestAndReplacePrefix(ref prefix, schemaname + '.' + orgname, ""))
                    {
                        cls.BaseClass = prefix;
                        cls.IsModified = true;
                    }
                    foreach (Item __prop in _child.Children)
                    {
                        Property prop = (Property)__prop;
                        if (prop.PropertyType == PropertyType.PropertyType_ObjectProperty)
                        {
                            prefix = prop.ObjectClass;
                            if (prefix.Equals(schemaname + '.' + orgname) && Schema.TestAndReplacePrefix(ref prefix, schemaname + '.' + orgname, ""))
                            {
                                prop.ObjectClass = prefix;
                                ((ObjectPropertyAttributesCollection)prop.Properties).ClassName = prefix;
                                prop.IsModified = true;
                            }
                        }
                        if (prop.PropertyType == PropertyType.PropertyType_AssociationProperty
                            && item.Name.Equals(schemaname)
                            && prop.AssociatedClass.Equals(orgname))
                        {
                            // For an association to the deleted class, the target and the identity
                            // property lists are cleared on both the property and its attribute
                            // collection.
                            prop.AssociatedClass = "";
                            prop.IdentityProperties.Clear();
                            ((AssociationPropertyAttributesCollection)prop.Properties).AssociatedClass = "";
                            ((AssociationPropertyAttributesCollection)prop.Properties).IdentityProperty.Clear();
                            prop.IsModified = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same-schema association targets are renamed to the bare class name. Qualified references
        /// are renamed when they equal "schema.class".
        /// </summary>
        public static void UpdateClassCascade(Item datastore, string schemaname, string orgname, string curname)
        {
            foreach (Item item in datastore.Children)
            {
                foreach (Item _child in item.Children)
                {
                    FeatureClass cls = (FeatureClass)_child;
                    string prefix = cls.BaseClass;
                    // Example: renaming class "C" to "D" in schema "S" changes a base class "S.C"
                    // to "S.D", while "S.CX" fails the Equals test and stays as it is.
                    if (prefix.Equals(schemaname + '.' + orgname) && Schema.TestAndReplacePrefix(ref prefix, schemaname + '.' + orgname, schemaname + '.' + curname))
                    {
                        cls.BaseClass = prefix;
                        cls.IsModified = true;
                    }

                    foreach (Item __prop in _child.Children)
                    {
                        Property prop = (Property)__prop;
                        if (prop.PropertyType == PropertyType.PropertyType_ObjectProperty)
                        {
                            prefix = prop.ObjectClass;
                            // Object-class references follow the same exact-match rule, and the
                            // attribute collection's ClassName is kept equal to ObjectClass.
                            if (prefix.Equals(schemaname + '.' + orgname) && Schema.TestAndReplacePrefix(ref prefix, schemaname + '.' + orgname, schemaname + '.' + curname))
                            {
                                prop.ObjectClass = prefix;
                                ((ObjectPropertyAttributesCollection)prop.Properties).ClassName = prefix;
                                prop.IsModified = true;
                            }
                        }

                        if (prop.PropertyType == PropertyType.PropertyType_AssociationProperty
                            && item.Name.Equals(schemaname)
                            && prop.AssociatedClass.Equals(orgname))
                        {
                            prop.AssociatedClass = curname;
                            ((AssociationPropertyAttributesCollection)prop.Properties).AssociatedClass = curname;
                            prop.IsModified = true;
                        }
                    }
                }
            }
        }

        public static List<string> GetPropertyDependants(Item datastore, string schemaname, string clsname, string orgname)
        {
            List<string> out_propset = new List<string>();

            foreach (Item item in datastore.Children)
            {
                foreach (Item _child in item.Children)
                {
                    foreach (Item __prop in _child.Children)
                    {
                        // The property being changed is itself skipped.
                        if (item.Name.Equals(schemaname) && _child.Name.Equals(clsname) && __prop.Name.Equals(orgname))
                            continue;
                        Property prop = (Property)__prop;

                        //if association property
                        if (item.Name.Equals(schemaname) && prop.AssociatedClass.Equals(clsname) &&
                            prop.PropertyType == PropertyType.PropertyType_AssociationProperty)
                        {
                            // First case: an association from any class in the same schema that
                            // targets clsname and uses orgname as an identity property.
                            for (int i = 0; i < prop.IdentityProperties.Count; ++i)
                            {
                                if (prop.IdentityProperties[i] == orgname)
                                {
                                    out_propset.Add(item.Name + '.' + _child.Name + '.' + prop.Name);
                                    break;
                                }
                            }
                        }

                        if (item.Name.Equals(schemaname) && _child.Name.Equals(clsname) &&
                            prop.PropertyType == PropertyType.PropertyType_AssociationProperty)
                        {
                            // Second case: an association declared on clsname itself that uses
                            // orgname as a reverse identity property. A self-association can meet
                            // both cases, so the Contains check keeps it listed once.
                            for (int i = 0; i < prop.ReverseIdentityProperties.Count; ++i)
                            {
                                if (prop.ReverseIdentityProperties[i] == orgname)
                                {
                                    string propname = item.Name + '.' + _child.Name + '.' + prop.Name;
                                    if (out_propset.Contains(propname))
                                        break;
                                    out_propset.Add(propname);
                                    break;
                                }
                            }


                        }
                    }
                }
            }
            // Each association property appears in the list at most once.
            return out_propset;
        }

        public static void DeletePropertyCascade(Item datastore, string schemaname, string clsname, string orgname)
        {
            foreach (Item item in datastore.Children)
            {
                foreach (Item _child in item.Children)
                {
                    if (item.Name.Equals(schemaname) && _child.Name.Equals(clsname))
                    {
                        FeatureClass cls = (FeatureClass)_child;
                        // The owning class is marked modified even if orgname is in none of its
                        // keys. Only the first matching identifier is removed, and only the first
                        // match in each unique constraint.
                        cls.IsModified = true;
                        for (int i = 0; i < cls.IdentifierProperties.Count; ++i)
                        {
                            if (cls.IdentifierProperties[i] == orgname)
                            {
                                cls.IdentifierProperties.RemoveAt(i);
                                cls.IsModified = true;
                                break;
                            }
                        }
                        foreach (List<string> uniquekey in cls.UniqueConstraints)
                        {
                            for (int i = 0; i < uniquekey.Count; ++i)
                            {
                                if (uniquekey[i] == orgname)
                                {
                                    uniquekey.RemoveAt(i);
                                    cls.IsModified = true;
                                    break;
                                }
                            }
                        }
                        bool modified;
                        // Empty unique constraints are removed one at a time, restarting the scan
                        // after each removal because RemoveAt shifts the indices; the loop ends
                        // after a pass that removes nothing. Example: constraints [], [B], [] lose
                        // both empty ones over two passes, and a third pass confirms none remain.
                        do
                        {
                            modified = false;
                            for (int i = 0; i < cls.UniqueConstraints.Count; ++i)
                            {
                                if (cls.UniqueConstraints[i].Count == 0)
                                {
                                    cls.UniqueConstraints.RemoveAt(i);
                                    modified = true;
                                    break;
                                }
                            }
                        } while (modified);
                    }
                    foreach (Item __prop in _child.Children)
                    {
                        Property prop = (Property)__prop;

                        //if association property
                        if (item.Name.Equals(schemaname) && prop.AssociatedClass.Equals(clsname) &&
                            prop.PropertyType == PropertyType.PropertyType_AssociationProperty)
                        {
                            // orgname is removed from the property's identity list and,
                            // separately, from its attribute collection's list so both copies stay
                            // in step; IsModified is set only when the property's own list
                            // changed.
                            for (int i = 0; i < prop.IdentityProperties.Count; ++i)
                            {
                                if (prop.IdentityProperties[i] == orgname)
                                {
                                    prop.IdentityProperties.RemoveAt(i);
                                    prop.IsModified = true;
                                    break;
                                }
                            }

                            AssociationPropertyAttributesCollection propattrs = (AssociationPropertyAttributesCollection)prop.Properties;
                            for (int i = 0; i < propattrs.IdentityProperty.Count; ++i)
                            {
                                if (propattrs.IdentityProperty[i] == orgname)
                                {
                                    propattrs.IdentityProperty.RemoveAt(i);
                                    break;
                                }
                            }                            
                        }

                        if (item.Name.Equals(schemaname) && _child.Name.Equals(clsname) &&
                            prop.PropertyType == PropertyType.PropertyType_AssociationProperty)
                        {
                            // Reverse identity properties get the same treatment for associations
                            // declared on the class that owns the deleted property.
                            for (int i = 0; i < prop.ReverseIdentityProperties.Count; ++i)
                            {
                                if (prop.ReverseIdentityProperties[i] == orgname)
                                {
                                    prop.ReverseIdentityProperties.RemoveAt(i);
                                    prop.IsModified = true;
                                    break;
                                }
                            }
                            AssociationPropertyAttributesCollection propattrs = (AssociationPropertyAttributesCollection)prop.Properties;
                            for (int i = 0; i < propattrs.ReverseIdentityProperties.Count; ++i)
                            {
                                if (propattrs.ReverseIdentityProperties[i] == orgname)
                                {
                                    propattrs.ReverseIdentityProperties.RemoveAt(i);
                                    break;
                                }
                            }
                        }
                        

                    }
                }
            }
        }

        public static void UpdatePropertyCascade(Item datastore, string schemaname, string clsname, string orgname, string curname)
        {
            foreach (Item item in datastore.Children)
            {
                foreach (Item _child in item.Children)
                {
                    if (item.Name.Equals(schemaname) && _child.Name.Equals(clsname))
                    {
                        FeatureClass cls = (FeatureClass)_child;
                        // Renames in place rather than removing: the first matching identifier,
                        // and the first match in each unique constraint, get curname and keep
                        // their positions.
                        for (int i = 0; i < cls.IdentifierProperties.Count; ++i)
                        {
                            if (cls.IdentifierProperties[i] == orgname)
                            {
                                cls.IdentifierProperties[i] = curname;
                                cls.IsModified = true;
                                break;
                            }
                        }
                        foreach (List<string> uniquekey in cls.UniqueConstraints)
                        {
                            for (int i = 0; i < uniquekey.Count; ++i)
                            {
                                if (uniquekey[i] == orgname)
                                {
                                    uniquekey[i] = curname;
                                    cls.IsModified = true;
                                    break;
                                }
                            }
                        }
                    }
                    foreach (Item __prop in _child.Children)
                    {
                        Property prop = (Property)__prop;

                        //if association property
                        if (item.Name.Equals(schemaname) && prop.AssociatedClass.Equals(clsname) &&
                            prop.PropertyType == PropertyType.PropertyType_AssociationProperty)
                        {
                            // Identity names are renamed in both the property's list and its
                            // attribute collection; only the first sets IsModified.
                            for (int i = 0; i < prop.IdentityProperties.Count; ++i)
                            {
                                if (prop.IdentityProperties[i] == orgname)
                                {
                                    prop.IdentityProperties[i] = curname;
                                    prop.IsModified = true;
                                    break;
                                }
                            }
                            AssociationPropertyAttributesCollection propattrs = (AssociationPropertyAttributesCollection)prop.Properties;
                            for (int i = 0; i < propattrs.IdentityProperty.Count; ++i)
                            {
                                if (propattrs.IdentityProperty[i] == orgname)
                                {
                                    propattrs.IdentityProperty[i] = curname;
                                    break;
                                }
                            }
                        }

                        if (item.Name.Equals(schemaname) && _child.Name.Equals(clsname) &&
                            prop.PropertyType == PropertyType.PropertyType_AssociationProperty)
                        {
                            // Reverse identity names on the owning class's associations are
                            // renamed the same way, in both lists.
                            for (int i = 0; i < prop.ReverseIdentityProperties.Count; ++i)
                            {
                                if (prop.ReverseIdentityProperties[i] == orgname)
                                {
                                    prop.ReverseIdentityProperties[i] = curname;
                                    prop.IsModified = true;
                                    break;
                                }
                            }
                            AssociationPropertyAttributesCollection propattrs = (AssociationPropertyAttributesCollection)prop.Properties;
                            for (int i = 0; i < propattrs.ReverseIdentityProperties.Count; ++i)
                            {
                                if (propattrs.ReverseIdentityProperties[i] == orgname)
                                {
                                    propattrs.ReverseIdentityProperties[i] = curname;
                                    break;
                                }
                            }
                        }
                    }
                }
            }
        }
        #region Utils
        public Schema Clone(bool isDeepClone)
        {
            // The copy has no parent and is marked not created. It gets a fresh FDO schema and
            // command stack, and the physical mapping is not copied.
            Schema schema = new Schema(null, Name, Description, false);
            if (isDeepClone)
            {
                // A deep clone also clones every FeatureClass and attaches each copy to the new
                // schema; a shallow clone has no classes.
                foreach (Item item in Children)
                {
                    FeatureClass cls = (FeatureClass)item;
                    FeatureClass clsclone = cls.Clone(isDeepClone);
                    clsclone.Attach(schema);
                }
            }
            return schema;
        }
        #endregion

    }
}
