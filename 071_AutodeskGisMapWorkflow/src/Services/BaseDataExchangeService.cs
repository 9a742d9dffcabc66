/*
 * Derived classes subscribe, raise and unsubscribe the real events. This class stores each handler
 * in a DataTable keyed on event name, payload and token, so each key holds at most one delegate.
 * An increasing ID column records insertion order, so the newest handler for an event name can be
 * found. Removing by name list unsubscribes through the derived class before deleting the row. The
 * instance stack starts with Guid.Empty so it is never empty at construction.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace Autodesk.Gis.Map.Workflow.Services
{
    /// <summary>
    /// Base class for data exchange services. Keeps a table of event handlers keyed by
    /// event name, payload and token, and a stack of running workflow instances.
    /// </summary>
    public abstract class BaseDataExchangeService
    {
        private const string EventHandlerColumnName = "EventHandler";
        /// <summary>
        /// Order matters: the constructor uses the first three names as key columns, the fourth for
        /// the delegate and the fifth for the long ID, all by index.
        /// </summary>
        private static string[] columnNames = new string[] { "EventName", "Payload", "Token", "EventHandler", "ID" };
        /// <summary>
        /// Starts at 0 and grows by one for each stored handler, so rows get IDs 0, 1, 2 and so on.
        /// IDs are not reused after a removal.
        /// </summary>
        private long recordId;

        protected Stack<Guid> workflowInstanceIds = new Stack<Guid>();
        protected DataTable eventHandlersTable = new DataTable("DataExchangeHandlersTable");

        /// <summary>
        /// The workflow instance currently on top of the stack
        /// </summary>
        public Guid CurrentWorkflowInstanceId
        {
            // Peek throws InvalidOperationException if PopWorkflowInstance has removed the initial
            // Guid.Empty entry.
            get { return workflowInstanceIds.Peek(); }
        }

        /// <summary>
        /// Constructor. Builds the handler table with a key of event name, payload and token.
        /// </summary>
        protected BaseDataExchangeService()
        {
            // Keeps CurrentWorkflowInstanceId readable on a new service before any instance is
            // pushed.
            workflowInstanceIds.Push(Guid.Empty);

            int index = 0;
            DataColumn column = null;
            DataColumn[] keyColumns = new DataColumn[3];
            for (; index < 3; index++)
            {
                column = new DataColumn(columnNames[index], typeof(string));
                keyColumns[index] = column;
            }
            eventHandlersTable.Columns.AddRange(keyColumns);

            column = new DataColumn(columnNames[index], typeof(Delegate));
            eventHandlersTable.Columns.Add(column);

            index++;
            column = new DataColumn(columnNames[index], typeof(long));
            eventHandlersTable.Columns.Add(column);

            // With this key, a second Rows.Add for the same event, payload and token would throw
            // ConstraintException. AddHandler checks first to avoid that.
            eventHandlersTable.PrimaryKey = keyColumns;
        }

        protected abstract void UnsubscribeHandler(string eventName, Delegate handler);

        public abstract void RemoveHandlers(string payload, string token);

        public abstract void RaiseEvent(string eventName, string payload, string token, EventArgs e);

        /// <summary>
        /// Registers a handler unless one is already registered for the same key
        /// </summary>
        public void AddHandler(string eventName, string payload, string token, Delegate handler)
        {
            // For a duplicate key, the existing delegate stays and the new handler is silently
            // ignored.
            Delegate existing = GetHandler(eventName, payload, token);
            if (existing == null)
            {
                eventHandlersTable.Rows.Add(new object[] { eventName, payload, token, handler, recordId++ });
            }
        }

        public void RemoveHandler(string eventName, string payload, string token)
        {
            DataRow row = eventHandlersTable.Rows.Find(new object[] { eventName, payload, token });
            if (row != null)
            {
                eventHandlersTable.Rows.Remove(row);
            }
        }

        public Delegate GetHandler(string eventName, string payload, string token)
        {
            DataRow row = eventHandlersTable.Rows.Find(new object[] { eventName, payload, token });
            if (row != null)
            {
                return row[EventHandlerColumnName] as Delegate;
            }
            return null;
        }

        /// <summary>
        /// Gets the most recently registered handler for the specified event
        /// </summary>
        public Delegate GetLastHandler(string eventName)
        {
            // Single quotes are doubled so the name stays one literal in the filter expression:
            // it's becomes 'it''s'. A null name formats as an empty literal and only matches empty
            // names.
            string escapedName = (eventName == null) ? null : eventName.Replace("'", "''");
            string filter = string.Format("{0}='{1}'", columnNames[0], escapedName);
            // Sorting by ID descending puts the most recently added of the remaining rows first.
            DataRow[] rows = eventHandlersTable.Select(filter, "ID DESC");
            if (rows.Length > 0)
            {
                return rows[0][EventHandlerColumnName] as Delegate;
            }
            return null;
        }

        protected void PopWorkflowInstance()
        {
            workflowInstanceIds.Pop();
        }

        protected virtual void RemoveHandlers(string[] eventNames, string payload, string token)
        {
            Delegate handler;
            foreach (string eventName in eventNames)
            {
                handler = GetHandler(eventName, payload, token);
                if (handler != null)
                {
                    // The derived class detaches the delegate before its row is deleted. The row
                    // removal runs even when no handler was stored.
                    UnsubscribeHandler(eventName, handler);
                }
                RemoveHandler(eventName, payload, token);
            }
        }
    }
}
