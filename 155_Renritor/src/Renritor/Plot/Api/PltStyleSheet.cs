/*
 * Wraps a name as a style sheet value whose equality and hash code depend only on that name, so
 * same-named instances can serve as one key in hashed collections.
 */
using System;

namespace Renritor.Plot.Api
{
    public class PltStyleSheet : IEquatable<PltStyleSheet>
    {
        private string name;

        internal PltStyleSheet( string name )
        {
            this.name = name;
        }

        public string Name
        {
            get
            {
                return name;
            }
        }

        public override string ToString()
        {
            return name;
        }

        public virtual bool Equals( PltStyleSheet other )
        {
            // Names are compared with string.Equals, which is ordinal and case-sensitive, so
            // "Dark" and "dark" are different sheets.
            if ( ( null == other ) || !other.name.Equals( this.name ) )
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        public override bool Equals( object other )
        {
            // Any object that is not a PltStyleSheet becomes null here, which the typed overload
            // reports as unequal.
            return Equals( other as PltStyleSheet );
        }

        public override int GetHashCode()
        {
            return name.GetHashCode();
        }

    }
}
