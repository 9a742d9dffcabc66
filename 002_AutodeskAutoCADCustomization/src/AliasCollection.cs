using System;
using System.Collections.Specialized;

namespace Autodesk.AutoCAD.Customization
{
    #region AliasCollection
    /// <summary>
    /// The AliasCollection is the collection of alias strings
    /// </summary>
    public class AliasCollection : CustomizationCollection
    {
        // constructors
        internal AliasCollection( CustomizationElement owner ) : base( owner ) {}
        /// <summary>
        /// Copies the strings in as given, with no duplicate check and no OnInsert.
        /// </summary>
        internal AliasCollection( CustomizationElement owner, StringCollection aliases ) : base( owner )
        {
            if (aliases != null && aliases.Count > 0)
            {
                foreach (String alias in aliases)
                    List.Add(alias);
            }
        }
        /// <summary>
        /// Copies the strings in as given, with no duplicate check and no OnInsert.
        /// </summary>
        internal AliasCollection( CustomizationElement owner, AliasCollection aliases ) : base( owner )
        {
            if (aliases != null && aliases.Count > 0)
            {
                foreach (String alias in aliases)
                    List.Add(alias);
            }
        }

        protected override void OnValidate(object value)
        {
            base.OnValidate (value);
            if( !(value is String) )
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
        }

        #region Public methods and properties

        /// <summary>
        /// Add an alias to the collection
        /// </summary>
        /// <param name="alias"></param>
        public void Add(String alias)
        {
            // Contains ignores case, so "LINE" is not added when "line" is present, except while
            // parsing.
            if (! CustomizationSection.IsParsing && Contains(alias))
                return;

            // OnInsert is raised by hand ahead of List.Add, whose own hooks also run.
            base.OnInsert(List.Count, alias);
            List.Add( alias );
        }

        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        public new String this[int index]
        {
            get { return (String)List[index]; }
            // The setter skips the duplicate check, so it can bring in an alias already present.
            set { List[index] = value; }
        }

        public void CopyTo(String[] array, int index)
        {
            List.CopyTo(array, index);
        }

        /// <summary>
        /// Drops an alias already present in any letter case, without an error.
        /// </summary>
        public void Insert( int index, String alias )
        {
            foreach (String s in List)
            {
                if( Util.IsEqualNoCase( s, alias ) )
                    return;
            }

            List.Insert( index, alias );
        }

        /// <summary>
        /// Look for an alias in the collection
        /// </summary>
        /// <param name="alias">alias to test against</param>
        /// <returns>the index in the collection, or -1 if not found</returns>
        public override int IndexOf( String alias )
        {
            // An empty alias always reports -1, so Contains is false for it.
            if( Util.IsEmpty( alias ) )
                return -1;

            for( int i = 0; i < List.Count; i++ )
            {
                String s = List[i] as String;

                if( Util.IsEqualNoCase( s, alias ) )
                    return i;
            }
            return -1;
        }

        /// <summary>
        /// Test if an alias is in the collection
        /// </summary>
        /// <param name="alias">the alias to check</param>
        /// <returns>true if the alias is in the collection</returns>
        public bool Contains( String alias )
        {
            if( IndexOf(alias) > -1 )
                return true;
            else
                return false;
        }

        /// <summary>
        /// Add an alias to the collection
        /// 
        /// new alias will be just before the insertBefore item
        /// if insertBefore is not found, the alias will just
        /// be added to the end of the collection.
        /// 
        /// duplicates are prevented, and the collection will
        /// return if the alias is already in it.
        /// </summary>
        /// <param name="alias"></param>
        /// <param name="insertBefore"></param>
        public void Add( String alias, String insertBefore )
        {
            // A null alias is ignored; an empty one passes, since IndexOf returns -1 for it.
            if( alias == null )
                return;

            // prevent duplicates
            if( IndexOf(alias) >= 0 )
                return;

            // An insertBefore that is null, empty or not found appends the alias.
            int index = IndexOf(insertBefore);

            if( index == -1 )
                List.Add( alias );
            else
                List.Insert( index, (Object)alias );
        }

        /// <summary>
        /// Remove an alias from the collection
        /// </summary>
        /// <param name="alias"></param>
        public void Remove(String alias)
        {
            int index = IndexOf(alias);

            if( index > -1 )
            {
                List.RemoveAt(index);
            }
        }

        /// <summary>
        /// Replace an existing alias with a new one.
        /// Can also be used for a rename.
        /// </summary>
        /// <param name="newAlias"></param>
        /// <param name="oldAlias"></param>
        public void Replace( String newAlias, String oldAlias)
        {
            // Does nothing when oldAlias is absent; newAlias is not checked against the aliases
            // already present.
            int index = IndexOf(oldAlias);

            if (index >= 0)
            {
                List[index] = newAlias;
            }
        }
        #endregion
    }
    #endregion
}
