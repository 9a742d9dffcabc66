/*
 * Holds the editable settings of an association property for the property grid: the associated
 * class name, delete rule, lock cascade, multiplicity, reverse name and multiplicity, and the
 * identity property lists on both sides. Attributes bind each public property to a converter or
 * drop-down editor in the other files. Those editors read Owner, its class and that class's schema
 * to build their choice lists. Setting AssociatedClass looks the name up in the owner's schema and
 * resets IdentityProperty. Clone copies every setting into a new instance for the same owner, with
 * separate lists.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows;
using System.Drawing.Design;
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Class for the PropertyGrid delegate for FDO AssociatedPropert Custom attributes.
    /// The various subclasses are for Associatedproperty
    /// </summary>
    public class AssociationPropertyAttributesCollection : PropertyAttributesCollection, ICloneable
    {
        /// <summary>
        /// Names of the grid properties declared below, kept as public static strings; each one
        /// matches the name of a property in this class.
        /// </summary>
        public static String PROP_ASSOCCLASS = "AssociatedClass";
        public static String PROP_DELRULE = "DeleteRule";
        public static String PROP_IDENTITYPROP = "IdentityProperty";
        public static String PROP_LOCKCASCADE = "LockCascade";
        public static String PROP_MULTIPLICITY = "Multiplicity";
        public static String PROP_REVERSENAME = "ReverseName";
        public static String PROP_REVERSEMULTI = "ReverseMultiplicity";
        public static String PROP_REVERSEPROP = "ReverseIdentityProperties";
        /// <summary>
        /// The property being edited. Its WeakParent is taken as the feature class, and that
        /// class's Parent as the schema, by the class lookup and by the converters.
        /// </summary>
        protected Property owner;

        /// <summary>
        /// Resolves AssociatedClass to a FeatureClass by name. The schema name comes from
        /// Owner.WeakParent.Parent, and that schema's own parent is passed as the search scope.
        /// Callers treat a null result as no class of that name.
        /// </summary>
        public static FeatureClass GetAssociatedClass(AssociationPropertyAttributesCollection assocAttributes)
        {
            string schemaName = assocAttributes.Owner.WeakParent.Parent.Name;
            FeatureClass fc = FeatureClass.LocateClass(assocAttributes.Owner.WeakParent.Parent.Parent, schemaName, assocAttributes.AssociatedClass);
            return fc;
        }
        
        [Browsable(false)]
        public Property Owner
        {
            get { return owner; }
            set { owner = value; }
        }

        /// <summary>
        /// Defaults are no associated class, the localized "many" multiplicity and the localized
        /// "zero" reverse multiplicity. These are the same strings that MultipicityTypeConverter
        /// and ReverseMultipicityTypeConverter offer.
        /// </summary>
        protected String associatedClass = "";
        private DeleteRule deleteRule;
        private List<String> identityProperty = new List<string>();
        private bool lockCascade;
        private String multiplicity = LocalizedStrings.GetString("AssocProperty.Multi_M");
        private String reverseName = "";
        private String reverseMultiplicity = LocalizedStrings.GetString("AssocProperty.ReverseMulti_Zero");
        private List<String> reverseIdentityProperties = new List<string>();
        /// <summary>
        /// Copies the owner's ReverseIdentityProperties into this object's own list, so grid edits
        /// do not alter the owner's list. All other settings keep their defaults until the caller
        /// assigns them.
        /// </summary>
        public AssociationPropertyAttributesCollection(Property owner)
        {
            this.Owner = owner;
            Item tempParent = owner.Parent;
            if (tempParent == null)
                tempParent = owner.WeakParent;
            foreach (string s in owner.ReverseIdentityProperties)
            {
                ReverseIdentityProperties.Add(s);
            }
        }

        #region ICloneable Members

        /// <summary>
        /// Builds a new instance for the same owner and copies every setting with cloneData. The
        /// constructor has already filled the clone's reverse list, and cloneData clears it before
        /// copying so no entry appears twice.
        /// </summary>
        public virtual object Clone()
        {
            AssociationPropertyAttributesCollection clone = new AssociationPropertyAttributesCollection(owner);
            cloneData(clone);
            return clone;
        }

        protected void cloneData(AssociationPropertyAttributesCollection clone)
        {
            // the associatedclass will need to be cloned.
            clone.AssociatedClass = (string)AssociatedClass.Clone();
            clone.DeleteRule = deleteRule;
            clone.LockCascade = lockCascade;
            clone.Multiplicity = (string)(multiplicity.Clone());
            clone.ReverseName = (string)(reverseName.Clone());
            clone.ReverseMultiplicity = (string)(this.reverseMultiplicity.Clone());
            // Runs after AssociatedClass was assigned, because that setter resets the clone's
            // identity list. Clearing and copying here leaves the clone with this object's entries
            // instead.
            clone.IdentityProperty.Clear();
            foreach (string s in IdentityProperty)
            {
                // these are string
                clone.IdentityProperty.Add(s);
            }
            if (ReverseIdentityProperties != null)
            {
                clone.ReverseIdentityProperties.Clear();
                foreach (String s in ReverseIdentityProperties)
                {
                    clone.ReverseIdentityProperties.Add(s);
                }
            }

        }
        #endregion


        /// <summary>
        /// The setter looks the name up in the schema. If the owner is an association property and
        /// the class exists, the identity list is refilled from the owner's stored identity
        /// properties when the owner already names that class, and emptied otherwise. A missing
        /// class also empties it. Example: the owner stores class Road with identity Id; setting
        /// Road restores Id, while setting River clears the list.
        /// </summary>
        [TypeConverter(typeof(DropDownAssocClassNameEditor))]
        public String AssociatedClass
        {
            get { return associatedClass; }
            set 
            {
                associatedClass = value;
                FeatureClass fc = GetAssociatedClass(this);
                if (this.Owner.PropertyType == PropertyType.PropertyType_AssociationProperty && fc != null)
                {
                    // if AssociatedClass is the same, which means the user clicked ok again,
                    // this is actually create new property without changing anything,
                    // the user do not want to lose the data.
                    if (this.Owner.AssociatedClass != null &&
                        this.Owner.AssociatedClass.Equals(fc.Name))
                    {
                        this.IdentityProperty.Clear();
                        foreach (String s in owner.IdentityProperties)
                        {
                            this.IdentityProperty.Add(s);
                        }
                    }
                    // if the user change the Asssociated Class, clear the identify property
                    // because it most likely does not work any more
                    else
                    {
                        this.IdentityProperty.Clear(); ;
                    }
                    return;
                }
                // the associatedclass does not exist, clear the identity property
                else
                {
                    this.IdentityProperty.Clear(); ;
                }
            }
        }

        [TypeConverter(typeof(DeleteRuleTypeConverter))]
        public DeleteRule DeleteRule
        {
            get { return deleteRule; }
            set { deleteRule = value; }
        }
        /// <summary>
        /// The setter copies the items into the existing list instead of replacing it, so anyone
        /// already holding the list sees the new entries.
        /// </summary>
        [Editor(typeof(IdentityPropertysEditor), typeof(UITypeEditor))]
        public List<String> IdentityProperty
        {
            get { return identityProperty; }
            set
            {
                identityProperty.Clear();
                foreach (string s in value)
                {
                    identityProperty.Add(s);
                }
            }
        }

        [TypeConverter(typeof(BooleanTypeConverter))]
        public bool LockCascade
        {
            get { return lockCascade; }
            set { lockCascade = value; }
        }

        [TypeConverter(typeof(MultipicityTypeConverter))]
        public String Multiplicity
        {
            get { return multiplicity; }
            set { multiplicity = value; }
        }
        public String ReverseName
        {
            get { return reverseName; }
            set { reverseName = value; }
        }

        [TypeConverter(typeof(ReverseMultipicityTypeConverter))]
        public String ReverseMultiplicity
        {
            get { return reverseMultiplicity; }
            set
            {
                reverseMultiplicity = value;
            }
        }

        /// <summary>
        /// Unlike IdentityProperty, this setter replaces the list object itself.
        /// </summary>
        [Editor(typeof(ReverseIdentityPropertysEditor), typeof(UITypeEditor))]
        public List<String> ReverseIdentityProperties
        {
            get { return reverseIdentityProperties; }
            set { reverseIdentityProperties = value; }
        }
    }
}
