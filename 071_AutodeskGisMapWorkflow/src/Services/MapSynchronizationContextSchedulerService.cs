/*
 * Runs workflow work on a SynchronizationContext, either blocking or queued, and falls back to the
 * calling thread when there is none. Timed work is delayed with a one-shot System.Threading.Timer
 * whose callback goes back through the same Schedule path. The timers dictionary is shared across
 * threads under a lock: Schedule adds, Cancel removes, and OnStopped disposes and clears every
 * entry.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Workflow.ComponentModel;
using System.Workflow.Runtime.Hosting;

namespace Autodesk.Gis.Map.Workflow.Services
{
    public sealed class MapSynchronizationContextSchedulerService : WorkflowSchedulerService
    {
        /// <summary>
        /// Captured in the constructor, so work goes to the context of the thread that built the
        /// service rather than the thread that schedules it.
        /// </summary>
        private SynchronizationContext originalContext;
        /// <summary>
        /// True means Send, which blocks the caller until the callback finishes; false means Post,
        /// which queues the callback and returns at once.
        /// </summary>
        private bool synchronousDispatch = true;
        private Dictionary<Guid, Timer> timers = new Dictionary<Guid, Timer>();

        public MapSynchronizationContextSchedulerService()
            : this(true)
        {

        }

        public MapSynchronizationContextSchedulerService(bool synchronousDispatch)
        {
            originalContext = SynchronizationContext.Current;
            this.synchronousDispatch = synchronousDispatch;
        }

        public bool SynchronousDispatch
        {
            get { return this.synchronousDispatch; }
        }

        protected override void Schedule(WaitCallback callback, Guid workflowInstanceId)
        {
            // Falls back to the scheduling thread's own context only when none was captured at
            // construction.
            SynchronizationContext context = originalContext != null ?
                originalContext : SynchronizationContext.Current;
            if (context != null)
            {
                // dispatch onto the SynchronizationContext
                if (this.SynchronousDispatch)
                {
                    context.Send(delegate(object o)
                        { callback(workflowInstanceId); }, null);
                }
                else
                {
                    context.Post(
                        delegate(object o) { callback(workflowInstanceId); }, null);
                }
            }
            else
            {
                // no available SynchronizationContext;
                // run the callback on the calling thread
                callback(workflowInstanceId);
            }
        }

        protected override void Schedule(WaitCallback callback,
                                         Guid workflowInstanceId, DateTime whenUtc, Guid timerId)
        {
            // Example: whenUtc 5 seconds after now waits 5 seconds; a time already past gives
            // zero, so the callback fires as soon as the timer starts.
            DateTime currentTime = DateTime.UtcNow;
            TimeSpan waitTime = 
                (whenUtc > currentTime) ? 
                    (whenUtc - currentTime) : TimeSpan.Zero;

            // non-recurring timer
            Timer timer =
                new Timer(
                    delegate(object state)
                    { Schedule(callback, workflowInstanceId); },
                    timerId, waitTime, new TimeSpan(-1));

            // The timer callback runs on a pool thread while Cancel and OnStopped may run
            // elsewhere, so every dictionary access takes this lock. A timerId already present
            // makes Add throw.
            lock (this.timers)
            {
                this.timers.Add(timerId, timer);
            }
        }

        protected override void Cancel(Guid timerGuid)
        {
            lock (this.timers)
            {
                // A timerGuid not in the dictionary makes the indexer throw before anything is
                // removed.
                this.timers[timerGuid].Dispose();
                this.timers.Remove(timerGuid);
            }
        }

        protected override void OnStopped()
        {
            lock (this.timers)
            {
                foreach (Timer t in this.timers.Values)
                {
                    // Disposing each timer stops any that have not fired yet; the empty using
                    // block is only there to call Dispose.
                    using (t) { }
                }
                
                this.timers.Clear();
            }

            base.OnStopped();
        }
    }
}
