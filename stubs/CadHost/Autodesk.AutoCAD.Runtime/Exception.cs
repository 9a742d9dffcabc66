// Stand-in for the CAD program's Autodesk.AutoCAD.Runtime exception, its error statuses and the
// runtime start-up that a drawing-engine host calls.
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.Runtime
{
    public enum ErrorStatus
    {
        OK = 0,
        BadXData,
        DuplicateRecordName,
        FileNotFound,
        FileSharingViolation,
        InvalidInput,
        KeyNotFound,
        UnknownKey,
        NotApplicable,
        NullObjectId,
        RegappIdNotFound,
        WasErased,
        DocumentIsLocked,
        DuplicateLock,
        InvalidIndex,
        NotInDatabase,
        UndefinedLineType,
    }

    public class Exception : System.Exception
    {
        public Exception(ErrorStatus errorStatus)
            : base("e" + errorStatus)
        {
            ErrorStatus = errorStatus;
        }

        public ErrorStatus ErrorStatus { get; private set; }
    }

    public static class RuntimeSystem
    {
        /// <summary>Makes the given services the current host services of the process.</summary>
        public static void Initialize(HostApplicationServices hostServices, int languageId)
        {
            HostApplicationServices.Current = hostServices;
        }
    }
}
