/*
 * Keeps recorded property changes per workflow name, one ChangeTable each, with a shared static
 * instance returned by GetInstance. The indexer throws for unknown names, so callers check
 * DoesEntryExistForWorkflow or call AddWorkflowEntry first. Adding a name that already exists
 * replaces its table with an empty one.
 */
using System.Collections.Generic;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
  public class WorkflowChangeRecorder
  {
    Dictionary<string, ChangeTable> changes = new Dictionary<string, ChangeTable>();

    public ChangeTable this[string name]
    {
      get { return changes[name]; }
      set { changes[name] = value; }
    }
    public bool DoesEntryExistForWorkflow(string workflowName)
    {
      return changes.ContainsKey(workflowName);
    }
    public void AddWorkflowEntry(string workflowName)
    {
      changes[workflowName] = new ChangeTable();
    }
    public void RemoveWorkflowEntry(string workflowName)
    {
      if (changes.ContainsKey(workflowName))
      {
        // The inner tables are emptied before removal, so any code still holding a reference to
        // them sees them cleared.
        foreach (string subWKey in changes[workflowName].Keys)
        {
          changes[workflowName][subWKey].Clear();
        }
        changes[workflowName].Clear();
        changes.Remove(workflowName);
      }
    }
    private static WorkflowChangeRecorder singleton = new WorkflowChangeRecorder();
    public static WorkflowChangeRecorder GetInstance()
    {
      return singleton;
    }
    public WorkflowChangeRecorder() { }
  }
}
