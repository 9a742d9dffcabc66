/*
 * A tracking service that gives every workflow the same profile. The profile is built once and
 * matches all workflow events, every execution status of any Activity type, and all user data.
 * Each channel forwards records to the Listener delegate captured when the channel is made. The
 * class also keeps one XML log per workflow file, in a set order: CreateNewLog writes a fresh
 * WorkflowExecution document, LogStatus inserts ActivityExecution elements before its closing
 * tail, and FinishLogging rereads and rewrites the document with the end time and result.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Workflow.Runtime;
using System.Workflow.Runtime.Tracking;
using System.Workflow.ComponentModel;
using System.Xml.Serialization;
using System.IO;

namespace Autodesk.Gis.Map.Workflow.Services
{

    /// <summary>
    /// A custom tracking service to track every event within Workflows. <see cref="System.Workflow.Runtime.Tracking.TrackingService"/>
    /// </summary>
    public class MapWorkflowTrackingService : TrackingService
    {
        /// <summary>
        /// Replaces the workflow file's own extension, so "a.xoml" logs to "a.log.xml".
        /// </summary>
        public static readonly string LogFileExtention = ".log.xml";
        private TrackingProfile _defaultProfile = null;

        /// <summary>
        /// The event to listen to when a tracking event comes
        /// </summary>
        public TrackingEventDelegate Listener;


        /// <summary>
        /// Constructor. Some kind of default profile
        /// </summary>
        public MapWorkflowTrackingService()
        {
            _defaultProfile = BuildDefaultProfile();
        }



        /// <summary>
        /// Overrides TrackingService.GetTrackingChannel.
        /// </summary>
        /// <param name="parameters"></param>
        /// <returns></returns>
        protected override TrackingChannel GetTrackingChannel(TrackingParameters parameters)
        {
            // The delegate value is copied into the channel now. Assigning Listener later does not
            // reach existing channels, and a channel made while Listener is null gets null.
            return new MapWorkflowTrackingChannel(Listener);
        }

        /// <summary>
        /// Overrides TrackingService.GetProfile
        /// </summary>
        /// <param name="workflowInstanceId"></param>
        /// <returns></returns>
        protected override TrackingProfile GetProfile(Guid workflowInstanceId)
        {
            return _defaultProfile;
        }

        /// <summary>
        /// Overrides TrackingService.GetProfile
        /// </summary>
        /// <param name="workflowType"></param>
        /// <param name="profileVersionId"></param>
        /// <returns></returns>
        protected override TrackingProfile GetProfile(Type workflowType, Version profileVersionId)
        {
            return _defaultProfile;
        }

        /// <summary>
        /// Overrides TrackingService.TryGetProfile
        /// </summary>
        /// <param name="workflowType"></param>
        /// <param name="profile"></param>
        /// <returns></returns>
        protected override bool TryGetProfile(Type workflowType, out TrackingProfile profile)
        {
            // Every type gets the shared profile and the lookup always succeeds. TryReloadProfile
            // returns false, so the runtime keeps the profile it already has.
            profile = _defaultProfile;
            return true;

        }

        /// <summary>
        /// Overrides TrackingService.TryReloadProfile
        /// </summary>
        /// <param name="workflowType"></param>
        /// <param name="workflowInstanceId"></param>
        /// <param name="profile"></param>
        /// <returns></returns>
        protected override bool TryReloadProfile(Type workflowType, Guid workflowInstanceId, out TrackingProfile profile)
        {
            profile = null;
            return false;
        }

        /// <summary>
        /// Construct a tracking profile with events to collect for various tracking points.
        /// </summary>
        /// <returns></returns>
        private TrackingProfile BuildDefaultProfile()
        {
            // The three track points together match every workflow event, activity status and user
            // data record, so nothing the runtime reports is filtered out.
            TrackingProfile profile = new TrackingProfile();

            //Workflow tracking points
            WorkflowTrackPoint workflowTrackPoint = new WorkflowTrackPoint();
            List<TrackingWorkflowEvent> events = new List<TrackingWorkflowEvent>();
            // Enum.GetValues returns a typed array, which implements
            // IEnumerable<TrackingWorkflowEvent>, so the cast succeeds and every event value is
            // included.
            events.AddRange(Enum.GetValues(typeof(TrackingWorkflowEvent)) as IEnumerable<TrackingWorkflowEvent>);
            WorkflowTrackingLocation location = new WorkflowTrackingLocation(events);
            workflowTrackPoint.MatchingLocation = location;
            profile.WorkflowTrackPoints.Add(workflowTrackPoint);

            //Activity tracking points
            ActivityTrackPoint activityTrackPoint = new ActivityTrackPoint();
            List<ActivityExecutionStatus> executionStatuses = new List<ActivityExecutionStatus>();
            executionStatuses.AddRange(Enum.GetValues(typeof(ActivityExecutionStatus)) as IEnumerable<ActivityExecutionStatus>);
            // The true flag matches derived types, so this location covers every activity, not
            // just the Activity base type.
            ActivityTrackingLocation activityTrackingLocation = new ActivityTrackingLocation(typeof(System.Workflow.ComponentModel.Activity), true, executionStatuses);
            activityTrackPoint.MatchingLocations.Add(activityTrackingLocation);
            profile.ActivityTrackPoints.Add(activityTrackPoint);

            //User data tracking points
            UserTrackPoint userTrackPoint = new UserTrackPoint();
            // With both derived-type flags set, user data of any argument type from any activity
            // is tracked.
            UserTrackingLocation userTrackingLocation = new UserTrackingLocation(typeof(object), typeof(System.Workflow.ComponentModel.Activity));
            userTrackingLocation.MatchDerivedActivityTypes = true;
            userTrackingLocation.MatchDerivedArgumentTypes = true;
            userTrackPoint.MatchingLocations.Add(userTrackingLocation);
            profile.UserTrackPoints.Add(userTrackPoint);

            //Default profile version
            profile.Version = new Version(1, 0, 0);

            return profile;
        }

        private string PopulateLogFilePath(string workflowFilePath)
        {
 
            FileInfo info = new FileInfo(workflowFilePath);
            // Example: "flows\a.xoml" gives "flows\a.log.xml" in the same directory.
            string logFilePath = info.DirectoryName + "\\" + Path.GetFileNameWithoutExtension(workflowFilePath) + LogFileExtention;
            if (File.Exists(logFilePath))
            {
                // Setting the attributes to Archive alone clears ReadOnly, which would otherwise
                // make File.Delete throw UnauthorizedAccessException. Any old log is deleted, so
                // each run starts a new file.
                File.SetAttributes(logFilePath, FileAttributes.Archive);
                File.Delete(logFilePath);
            }

            return logFilePath;
        }

        /// <summary>
        /// Creates a new record document with specified path in the same folder as specified file
        /// </summary>
        /// <param name="workflowFilePath"></param>
        /// <returns></returns>
        public string CreateNewLog(string workflowFilePath,DateTime start)
        {
            string logFilePath = PopulateLogFilePath(workflowFilePath);

            WorkflowExecution execution = new WorkflowExecution();
            execution.FileName = workflowFilePath;
            execution.Start = start;
            XmlSerializer serialier = new XmlSerializer(typeof(WorkflowExecution));
            // Creates the file, or replaces it, and writes the serialized execution with the
            // StreamWriter's default UTF-8 encoding.
            using (StreamWriter writer = new StreamWriter(logFilePath))
            {
                serialier.Serialize(writer, execution);
            }
            return logFilePath;
        }

        private static string EscapeXml(object value)
        {
            // SecurityElement.Escape replaces <, >, &, " and ' with entities. Null stays null and
            // joins into the string as empty text.
            return value == null ? null : System.Security.SecurityElement.Escape(value.ToString());
        }

        private string ToXml(ActivityExecutionType activity)
        {
            // Text values are escaped before they are joined in, so names and descriptions may
            // hold XML special characters.
            string xml = "  <ActivityExecution> <WorkflowFileName>" + EscapeXml(activity.WorkflowFileName) + "</WorkflowFileName> <Name>" + EscapeXml(activity.Name) + "</Name> <ID>" + activity.ID + "</ID> <Result>" + EscapeXml(activity.Result) + "</Result> ";
            if (!String.IsNullOrEmpty(activity.Description))
            {
                xml += "<Description>" + EscapeXml(activity.Description) + "</Description> ";
            }
            xml += "<Duration>" + activity.Duration + "</Duration> </ActivityExecution>";
            return xml;
        }

        public void LogStatus(string statusFilePath, ActivityExecutionType activity)
        {
            string tail = String.Empty;
            using (FileStream sr = new FileStream(statusFilePath, FileMode.Open, FileAccess.Read))
            {
                StreamReader reader = new StreamReader(sr);
                // Reads at most the last 80 characters. A 1000-byte file is read from position
                // 920, and a file shorter than 80 is read whole.
                int len = (int)reader.BaseStream.Length;
                int chop = 80;
                if (len < chop)
                {
                    chop = len;
                }
                reader.BaseStream.Seek(len - chop, SeekOrigin.Begin);
                char[] terminator = new char[chop];
                reader.Read(terminator, 0, chop);
                reader.Close();
                string terminatorString = new string(terminator);
                // Captures any spaces before <End>, the End element, and the closing
                // </WorkflowExecution> with the whitespace around it. With no match, tail is empty
                // and nothing is written.
                System.Text.RegularExpressions.Regex regex = new System.Text.RegularExpressions.Regex(@"(?<tail> *<End>.+</End>\s+</WorkflowExecution>\s*)");
                System.Text.RegularExpressions.Match m = regex.Match(terminatorString);
                tail = m.Groups["tail"].Value;
            }

            if (!String.IsNullOrEmpty(tail))
            {
                using (FileStream stream = new FileStream(statusFilePath, FileMode.Open, FileAccess.Write))
                {
                    StreamWriter writer = new StreamWriter(stream, Encoding.UTF8);
                    // Writing starts where the captured tail begins, counted by its length in
                    // characters. The activity line goes first and the tail is written back after
                    // it, so the file grows by one element.
                    writer.BaseStream.Seek(writer.BaseStream.Length - tail.Length, SeekOrigin.Begin);
                    writer.WriteLine(ToXml(activity));
                    writer.Write(tail);
                    writer.Close();
                }
            }
        }

        public void FinishLogging(string statusFilePath, DateTime endTime, TrackingWorkflowEvent workflowEventType)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(WorkflowExecution));
            WorkflowExecution execution;
            using (StreamReader sr = new StreamReader(statusFilePath))
            {
                // The whole document is read into the object model, and the rewrite below is
                // produced from that object alone.
                execution = serializer.Deserialize(sr) as WorkflowExecution;
            }

            if (execution != null)
            {
                execution.End = endTime;
                // Result holds the event's enum name, such as "Completed" or "Terminated".
                execution.Result = workflowEventType.ToString();

                using (StreamWriter writer = new StreamWriter(statusFilePath))
                {
                    serializer.Serialize(writer, execution);
                }

            }
        }
    }
}
