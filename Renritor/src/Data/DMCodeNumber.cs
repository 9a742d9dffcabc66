using System;

namespace Renritor.Data
{
    /// <summary>
    /// The code of a data model (for example "2.2.0"); a connection lists the data models its
    /// database holds by these codes.
    /// </summary>
    public struct DMCodeNumber : IEquatable<DMCodeNumber>
    {
        private readonly string code;

        public DMCodeNumber(string code)
        {
            if (code == null)
                throw new ArgumentNullException("code");
            this.code = code.Trim();
        }

        public bool Equals(DMCodeNumber other)
        {
            return string.Equals(code, other.code, StringComparison.Ordinal);
        }

        public override bool Equals(object obj)
        {
            return obj is DMCodeNumber && Equals((DMCodeNumber)obj);
        }

        public override int GetHashCode()
        {
            return code == null ? 0 : code.GetHashCode();
        }

        public override string ToString()
        {
            return code;
        }
    }
}
