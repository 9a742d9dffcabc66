/*
 * Hosts one shared Windows Workflow runtime that loads workflow markup files, runs them, and
 * tracks nested runs so a file cannot start again while an earlier run of it is still active.
 * RunWorkflow resolves the path and checks the running stack, then CreateWorkflow makes working
 * copies, pushes a Guid.Empty placeholder and creates the instance. When the tracking service
 * reports the Created event, the placeholder is swapped for the real instance id. The runtime's
 * completed, terminated and aborted events then pop the stack, record a true or false ending
 * status, and are forwarded to subscribers. All of this bookkeeping lives in the fields of the
 * single instance.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Workflow.Runtime;
using System.Workflow.Activities;
using System.Workflow.Runtime.Configuration;
using System.Workflow.Runtime.Hosting;
using System.Workflow.ComponentModel;
using System.Workflow.Runtime.Tracking;
using System.IO;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Xml;
using System.Xml.Linq;

namespace Autodesk.Gis.Map.Workflow.Services.Runtime
{
    /// <summary>
    /// Built only through GetInstance, which hands every caller the same object and therefore the
    /// same runtime and bookkeeping.
    /// </summary>
    public sealed class MapWorkflowRuntimeService : IMapWorkflowRuntimeService
    {
        #region Event Definitions
        /// <summary>
        /// Workflow tracking event sender
        /// </summary>
        public event EventHandler<TrackingEventArgs> TrackingEvent;

        /// <summary>
        /// Workflow created event sender
        /// </summary>
        public event EventHandler<WorkflowEventArgs> WorkflowCreated;

        /// <summary>
        /// Workflow completed event sender
        /// </summary>
        public event EventHandler<WorkflowCompletedEventArgs> WorkflowCompleted;

        /// <summary>
        /// Workflow terminated event sender
        /// </summary>
        public event EventHandler<WorkflowTerminatedEventArgs> WorkflowTerminated;

        /// <summary>
        /// Workflow aborted event sender
        /// </summary>
        public event EventHandler<WorkflowEventArgs> WorkflowAborted;

        #endregion
 
        /// <summary>
        /// Path of the workflow being created, held from InitializeExecution until UpdateInfo
        /// copies it under the real instance id; set to null when a run finishes or is cancelled.
        /// </summary>
        private string _currentWorkflowFile = string.Empty;
        /// <summary>
        /// Refreshed on every tracking event from the workflow environment of the calling thread,
        /// so it names whichever instance reported last.
        /// </summary>
        private Guid _currentWorkflowInstanceId = Guid.Empty;
        /// <summary>
        /// Maps instance id to full workflow path; a Guid.Empty key marks a run whose real id is
        /// not yet known.
        /// </summary>
        private Dictionary<Guid, string> _fileNames = new Dictionary<Guid, string>();
        /// <summary>
        /// Ending status per instance, kept after the run is popped so RunWorkflow can read it
        /// after Start, and discarded only when the next outermost run begins.
        /// </summary>
        private Dictionary<Guid, bool> _endingStatus = new Dictionary<Guid, bool>();
        /// <summary>
        /// Nested runs in LIFO order; the top is taken to be the innermost workflow, which is
        /// assumed to end first.
        /// </summary>
        private Stack<Guid> _runningWorkflows = new Stack<Guid>();

        /// <summary>
        /// Selects which public event postprocessWorkflowExecution raises; the numeric values are
        /// not used elsewhere in this class.
        /// </summary>
        internal enum WorkflowEventType
        {
            Completed = 0,
            Terminated,
            Aborted
        }

        #region Constructors

        /// <summary>
        /// Any failure while reading the services file is swallowed, and a runtime with default
        /// configuration is used instead.
        /// </summary>
        private MapWorkflowRuntimeService()
        {
            // load our runtime
            WorkflowRuntimeSection section = null;
            try
            {
               string servicesFile = WorkflowOptionsManager.Instance.Options.WorkflowServicesFile;
                if (File.Exists(servicesFile))
                {
                    using (XmlTextReader r = new XmlTextReader(servicesFile))
                    {
                        // With a null resolver, external entities and DTDs referenced by the
                        // configuration file are not fetched.
                        r.XmlResolver = null;
                        section = new MapWorkflowRuntimeSection(r);
                    }
                }
            }
            catch (Exception ) { }
           
            if (section != null)
            {
                _runtime = new WorkflowRuntime(section);
            }
            else
            {
                _runtime = new WorkflowRuntime();
            }

            // register tracking services
            AddServices(_runtime);
           
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// If you customize the WorkflowRuntimeSection of Autodesk.Map.Workflow.Services.exe.config, you can call this method to load workflow rumtime service.
        /// </summary>
        /// <returns></returns>
        public static MapWorkflowRuntimeService GetInstance()
        {
          
            // Created lazily on first request; later calls return the cached instance.
            if (_service == null)
            {
                _service = new MapWorkflowRuntimeService();
            }
            return _service;

        }
        /// <summary>
        /// Before you call this method, you need to call the MapWorkflowRuntimeService.GetInstance()) method.
        /// </summary>
        public Guid CurrentWorkflowInstanceId
        {
            get
            {
                return _currentWorkflowInstanceId;
            }
            private set
            {
                _currentWorkflowInstanceId = value;
            }
        }

        /// <summary>
        /// Before you call this method, you need to call the MapWorkflowRuntimeService.GetInstance()) method.
        /// </summary>
        public string CurrentWorkflowFileName
        {
            get
            {
                // Returns null while no file is recorded for the last reported instance id, for
                // example Guid.Empty before the Created tracking event arrives.
                return FindWorkflowFileName(CurrentWorkflowInstanceId);
            }
        }
        
        internal Stack<Guid> RunningWorkflows
        {
            get
            {
                return _runningWorkflows;
            }
        }

        /// <summary>
        /// Before you call this method, you need to call the MapWorkflowRuntimeService.GetInstance()) method.
        /// </summary>
        public int RunningWorkflowCount
        {
            get
            {
                return _runningWorkflows.Count;
            }
        }

        /// <summary>
        /// Before you call this method, you need to call the MapWorkflowRuntimeService.GetInstance()) method.
        /// </summary>
        public WorkflowRuntime Runtime
        {
            get
            {
                return _runtime;
            }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Before you call this method, you need to call the MapWorkflowRuntimeService.GetInstance()) method.
        /// </summary>
        public void StartRuntime()
        {
            Runtime.StartRuntime();
        }

        /// <summary>
        /// Before you call this method, you need to call the MapWorkflowRuntimeService.GetInstance()) method.
        /// </summary>
        public void StopRuntime()
        {
            Runtime.StopRuntime();
        }

        /// <summary>
        /// Before you call this method, you need to call the MapWorkflowRuntimeService.GetInstance()) method.
        /// </summary>
        public bool IsStarted
        {
            get
            {
                return Runtime.IsStarted;
            }
        }

        /// <summary>
        /// Before you call this method, you need to call the MapWorkflowRuntimeService.GetInstance()) method.
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public bool RunWorkflow(string fileName, Dictionary<string, Object> parameters)
        {
            // Defaults to making fresh working copies of the workflow and rules files before the
            // run.
            return RunWorkflow(fileName, parameters, true);
        }
       
        /// <summary>
        /// Before you call this method, you need to call the MapWorkflowRuntimeService.GetInstance()) method.
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="parameters"></param>
        /// <param name="useOrigin"></param>
        /// <returns></returns>
        public bool RunWorkflow(string fileName, Dictionary<string, Object> parameters, bool useOrigin)
        {
            FileInfo mapWorkflowFileInfo = new FileInfo(fileName);
            // Compared case-insensitively against every entry on the running stack, so a workflow
            // that directly or indirectly invokes its own file is refused.
            if (IsRunning(mapWorkflowFileInfo.FullName))
            {
                throw new ApplicationException(Resource.LocalizedStrings.GetString("ForbidInvokingWorkflowRecursively"));
            }

            WorkflowInstance instance = null;
            try
            {
                // A null instance, a validation failure or any other exception makes the method
                // return false.
                instance = CreateWorkflow(mapWorkflowFileInfo.FullName, parameters, useOrigin);
                if(instance != null)
                {
                    instance.Start();
                    // Gives true only if FinishExecution has already stored a Completed result for
                    // this id; if no ending has been recorded yet, the answer is false.
                    return FindEndingStatus(instance.InstanceId);
                }
            }
            catch (System.Workflow.ComponentModel.Compiler.WorkflowValidationFailedException ex)
            {
                StringBuilder details = new StringBuilder();
                // Each validation error is shown on its own line beneath the exception message in
                // one error dialog.
                foreach (ValidationError error in ex.Errors)
                {
                    details.Append(error.ErrorText + "\n");
                }

                SimpleUserInteracting.ShowError(ex.Message + "\n" + details.ToString());
            }
            catch (Exception) { }
            // Any other exception is swallowed here, so callers only see false.
            return false;
        }

        /// <summary>
        /// Before you call this method, you need to call the MapWorkflowRuntimeService.GetInstance()) method.
        /// </summary>
        /// <param name="instanceId"></param>
        /// <returns></returns>
        public string FindWorkflowFileName(Guid instanceId)
        {
            // Returns null for unknown ids rather than throwing.
            if (_fileNames.ContainsKey(instanceId))
            {
                return _fileNames[instanceId];
            }
            else
            {
                // in the case running the last workflow file in recusion
                return null;
            }
        }

        #endregion

        #region Private Methods

        private void AddServices(WorkflowRuntime runtime)
        {
            runtime.AddService(new MapSynchronizationContextSchedulerService(true));
            
            MapWorkflowTrackingService service = new MapWorkflowTrackingService();
            // Routes every tracking record through OnTrackingEvent, which replaces the Guid.Empty
            // placeholder with the real instance id.
            service.Listener += OnTrackingEvent;
            runtime.AddService(service);

            // Extra exchange services are loaded from the options file only when the configuration
            // already supplied an ExternalDataExchangeService.
            ExternalDataExchangeService exService = runtime.GetService<ExternalDataExchangeService>();
            if (exService == null)
            {
                exService = new ExternalDataExchangeService();
                runtime.AddService(exService);
            }
            else
            {
                string externalDataExchangeFile = WorkflowOptionsManager.Instance.Options.ExternalDataExchangeServicesFile;
                if (File.Exists(externalDataExchangeFile))
                {
                    var d = XDocument.Load(externalDataExchangeFile);
                    // Reads the type attribute of each configuration/Services/add element.
                    var attributes = d.Elements("configuration").Elements("Services").Elements("add").Select(c => c.Attribute("type"));
                    try
                    {
                        // A type that cannot be resolved or created throws, is caught outside the
                        // loop, and skips every entry after it.
                        foreach (var attribute in attributes)
                        {
                            string typeName = attribute.Value;
                            if (!string.IsNullOrEmpty(typeName))
                            {
                                Type type = Type.GetType(typeName);
                                object service1 = Activator.CreateInstance(type);
                                exService.AddService(service1);
                            }
                        }
                    }
                    catch (Exception) { }
                }
            }
            
            // Only the creation event is subscribed permanently; the ending events are attached
            // per outermost run in registerAllHandlers.
            runtime.WorkflowCreated += runtime_WorkflowCreated;
        }

        private void unregisterAllHandlers()
        {
            // This runs before FinishExecution pops, so a count of 1 means the outermost run is
            // ending; inner runs leave the handlers attached for their parent.
            if (RunningWorkflowCount == 1)
            {
                _runtime.WorkflowCompleted -= runtime_WorkflowCompleted;
                _runtime.WorkflowTerminated -= runtime_WorkflowTerminated;
                _runtime.WorkflowAborted -= runtime_WorkflowAborted;
            }
        }

        private void registerAllHandlers()
        {
            // The placeholder is pushed before the runtime creates the instance, so the count is 1
            // only for an outermost run. Nested runs see 2 or more and do not subscribe again,
            // which prevents handlers from being attached twice.
            if (RunningWorkflowCount == 1)
            {   
                _runtime.WorkflowCompleted += runtime_WorkflowCompleted;
                _runtime.WorkflowTerminated += runtime_WorkflowTerminated;
                _runtime.WorkflowAborted += runtime_WorkflowAborted;   
            }
        }

        void runtime_WorkflowAborted(object sender, WorkflowEventArgs e)
        {
            postprocessWorkflowExecution(WorkflowEventType.Aborted, sender, e, false);
        }

        void runtime_WorkflowTerminated(object sender, WorkflowTerminatedEventArgs e)
        {
            postprocessWorkflowExecution(WorkflowEventType.Terminated, sender, e, false);
        }

        void runtime_WorkflowCompleted(object sender, WorkflowCompletedEventArgs e)
        {
            postprocessWorkflowExecution(WorkflowEventType.Completed, sender, e, true);
        }

        private void postprocessWorkflowExecution(WorkflowEventType eventType, object sender, EventArgs e, bool endingStatus)
        {
            // The count must be read before FinishExecution pops, or the outermost run would never
            // unsubscribe.
            unregisterAllHandlers();
            // Relies on the last tracking event having set CurrentWorkflowInstanceId to the ending
            // instance; otherwise the looked-up name may be null.
            WorkflowChangeRecorder.GetInstance().RemoveWorkflowEntry(CurrentWorkflowFileName);
            // Records the result and pops the stack before subscribers are notified, so handlers
            // already see the reduced RunningWorkflowCount.
            FinishExecution(endingStatus);

            switch (eventType)
            {
                case WorkflowEventType.Completed:
                    if (WorkflowCompleted != null)
                    {
                        WorkflowCompleted(sender, e as WorkflowCompletedEventArgs);
                    }
                    break;
                case WorkflowEventType.Aborted:
                    if (WorkflowAborted != null)
                    {
                        WorkflowAborted(sender, e as WorkflowEventArgs);
                    }
                    break;
                case WorkflowEventType.Terminated:
                    if (WorkflowTerminated != null)
                    {
                        WorkflowTerminated(sender, e as WorkflowTerminatedEventArgs);
                    }
                    break;
            }
        }

        void runtime_WorkflowCreated(object sender, WorkflowEventArgs e)
        {
            registerAllHandlers();

            if (WorkflowCreated != null)
            {
                WorkflowCreated(sender, e);
            }
        }


        private void OnTrackingEvent(object sender, TrackingEventArgs args)
        {
            // get the worflow instance id, fill in this property for temporary instance
            this.CurrentWorkflowInstanceId = WorkflowEnvironment.WorkflowInstanceId;

            WorkflowTrackingRecord record = args.TrackingRecord as WorkflowTrackingRecord;
            // Trace of a nested run: outer A pushes Empty, and its Created record turns it into
            // idA. Inner B pushes Empty onto [idA], and its Created record pops Empty and pushes
            // idB.
            if (record != null && record.TrackingWorkflowEvent == TrackingWorkflowEvent.Created)
            {
                UpdateInfo(CurrentWorkflowInstanceId);
            }

            if (TrackingEvent != null)
            {
                TrackingEvent(sender, args);
            }
        }  

        private WorkflowInstance CreateWorkflow(string fileName, Dictionary<string, Object> parameters, bool useOrigin)
        {
            // The rules file sits beside the workflow file, and its working copy is read only if
            // the rules file itself exists.
            string rulesFileName = FilerUtil.GetRulesFileName(fileName);
            bool isExisting = File.Exists(rulesFileName);
            // When useOrigin is false no copies are made, so the working files from an earlier run
            // must still exist, because both readers below always open working file names.
            if (useOrigin)
            {
                FilerUtil.CreateWorkingFile(fileName);
                if (isExisting)
                {
                    FilerUtil.CreateWorkingFile(rulesFileName);
                }
            }

            // A null parameter set becomes an empty dictionary, because the runtime expects a
            // dictionary.
            Dictionary<string, Object> parameter = parameters;
            if (parameter == null)
            {
                parameter = new Dictionary<string, Object>();
            }

            // Started lazily, so callers need not call StartRuntime first.
            if (!Runtime.IsStarted)
            {
                Runtime.StartRuntime();
            }

            XmlReader rulesReader = null;
            try
            {
                // Must come before Runtime.CreateWorkflow, because the Created tracking event
                // expects the Guid.Empty placeholder to be on the stack already.
                InitializeExecution(fileName);

                if (isExisting)
                {
                    rulesReader = XmlReader.Create(FilerUtil.GetWorkingFileName(rulesFileName));
                }

                WorkflowInstance instance = null;
                using (XmlReader reader = XmlReader.Create(FilerUtil.GetWorkingFileName(fileName)))
                {
                    instance = Runtime.CreateWorkflow(reader, rulesReader, parameter);
                }
                return instance;
            }
            catch (Exception ex)
            {
                // Removes the placeholder so a failed creation leaves the stack and dictionaries
                // as they were before the call.
                CancelExecution();
                throw ex;
            }
            finally
            {
                // The rules reader is closed on success and failure alike; the markup reader is
                // closed by its using block.
                if (rulesReader != null)
                {
                    rulesReader.Close();
                }
            }
        }

        private bool FindEndingStatus(Guid instanceId)
        {
            // Missing ids count as false rather than throwing.
            return _endingStatus.ContainsKey(instanceId) && _endingStatus[instanceId];
        }

        private bool IsRunning(string fileName)
        {
            // Every id on the stack has a _fileNames entry under the kept invariant, so this
            // lookup does not miss.
            foreach (Guid id in RunningWorkflows)
            {
                if (string.Compare(_fileNames[id], fileName, true) == 0)
                {
                    return true;
                }
            }
            return false;
        }

        private void InitializeExecution(string fileName)
        {
            // Results from earlier outermost runs are discarded only when nothing is running,
            // which keeps the entries of enclosing workflows intact.
            if (RunningWorkflows.Count == 0)
            {
                _fileNames.Clear();
                _endingStatus.Clear();
            }
            // Add throws if a Guid.Empty entry is still present, so any earlier placeholder must
            // already have been replaced by UpdateInfo or removed by CancelExecution.
            _fileNames.Add(Guid.Empty, fileName);
            _currentWorkflowFile = fileName;
            _endingStatus.Add(Guid.Empty, false);
            _runningWorkflows.Push(Guid.Empty);
        }

        private void UpdateInfo(Guid instanceId)
        {
            // Assumes the placeholder is on top of the stack. The pop-then-push keeps the stack
            // depth while swapping Empty for the real id.
            _fileNames.Remove(Guid.Empty);
            _fileNames.Add(instanceId, _currentWorkflowFile);
            _endingStatus.Remove(Guid.Empty);
            _endingStatus.Add(instanceId, false);
            _runningWorkflows.Pop();
            _runningWorkflows.Push(instanceId);
        }

        private void CancelExecution()
        {
            // Undoes InitializeExecution entry by entry; the dictionaries are not cleared, because
            // InitializeExecution only clears them when the stack is empty.
            _fileNames.Remove(Guid.Empty);
            _endingStatus.Remove(Guid.Empty);
            _runningWorkflows.Pop();
            _currentWorkflowFile = null;
        }

        private void FinishExecution(bool endingStatus)
        {
            // Writes the status for the top of the stack rather than for the event's instance id,
            // so the ending workflow is assumed to be the innermost one. For example, with [idA,
            // idB], idB is marked first and idA later.
            _endingStatus[_runningWorkflows.Peek()] = endingStatus;
            _runningWorkflows.Pop();
            _currentWorkflowFile = null;
        }

        private static MapWorkflowRuntimeService _service;
        private WorkflowRuntime _runtime;

        #endregion
    }
}
