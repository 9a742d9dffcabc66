/*
 * An exception type derived from RenritorException that hands its message, and optionally a
 * causing inner exception, to the base constructors.
 */
using System;
using Renritor.Exception;

namespace Renritor.License.Exceptions
{
    [Serializable]
   public class LicenseException: Renritor.Exception.RenritorException
    {
       public LicenseException(string message, System.Exception innerException):
           base(message, innerException)
        {}

        public LicenseException(string message):
            base(message)
        {}
    }
}
