/*
 * Two exceptions for failed sign-ins, one for an unknown user name and one for a wrong password;
 * both pass LoginException the same format with the user name as its one argument, so the message
 * alone doesn't tell which check failed.
 */
using System;
using System.Runtime.Serialization;
using Renritor.Data.Sys;

namespace Renritor.Data
{
    /// <summary>Signing in failed: no user of that name.</summary>
    [Serializable]
    public class InvalidUsernameException : LoginException
    {
        public InvalidUsernameException(string userName)
            : base("Unknown user name or wrong password: {0}", new[] { userName })
        {
        }

        /// <summary>
        /// Deserialization constructor that a [Serializable] exception needs; it only hands the
        /// stored data on to LoginException.
        /// </summary>
        protected InvalidUsernameException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }

    /// <summary>Signing in failed: the password is wrong.</summary>
    [Serializable]
    public class InvalidPasswordException : LoginException
    {
        public InvalidPasswordException(string userName)
            : base("Unknown user name or wrong password: {0}", new[] { userName })
        {
        }

        protected InvalidPasswordException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
