/*
 * Turns keyboard input in a workflow designer view into designer commands, host events and a pan
 * mode. OnKeyDown sends each key to one of three places: a standard command through
 * InvokeStandardCommand, one of the toolbar events for the host to handle, or the pan toggle. Pan
 * mode depends on two fields working together. bInPan records the state, and panMessageFilter is
 * the one filter object that PanCommand adds or removes. Each time the flag is flipped, PanCommand
 * must be called with the new value, and then PanStatusChanged is raised, so the filter
 * registration and any listeners stay in step with the flag.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.ComponentModel.Design;
using System.Collections;

using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Windows.Markup;
using System.Workflow.ComponentModel.Serialization;
using System.Diagnostics;
using System.Windows;
using Autodesk.Gis.Map.Workflow.Services;

using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Windows;

namespace Autodesk.Gis.Map.Workflow.Designer
{
    /// <summary>
    /// Designer view that adds keyboard shortcuts, a confirmation before delete, and a pan mode to
    /// the base workflow view.
    /// </summary>
    class MapWorkflowView : WorkflowView
    {
        /// <summary>
        /// A single filter instance is created once and reused, so the object removed when pan ends
        /// is the same one that was added when it began.
        /// </summary>
        MapPanningMessageFilter panMessageFilter;
        /// <summary>
        /// True exactly while panMessageFilter is registered with the view. Every change to it goes
        /// through PanCommand.
        /// </summary>
        private bool bInPan;

        /// <summary>
        /// Raised after each pan toggle and carries the new pan state.
        /// </summary>
        public event PanStatusChangedEventHandler PanStatusChanged;

        #region 辅助工具栏响应消息
        /// <summary>
        /// These events are raised with a null sender and null arguments, so handlers cannot rely
        /// on either.
        /// </summary>
        public event RoutedEventHandler CreateNewWorkflow;
        public event RoutedEventHandler OpenWorkflow;
        public event RoutedEventHandler SaveWorkflow;
        public event RoutedEventHandler SaveAsWorkflow;
        public event RoutedEventHandler UndoEditWorkflow;
        public event RoutedEventHandler RedoEditWorkflow;
        public event RoutedEventHandler PrintWorkflow;
        public event RoutedEventHandler RunWorkflow;
        public event RoutedEventHandler ShowToolBox;
        public event RoutedEventHandler ShowPropertyGrid;
        public event RoutedEventHandler RefreshWorkflow;

        #endregion


        /// <summary>
        /// Pan starts off, and the filter is only registered once the Pan command is invoked.
        /// </summary>
        public MapWorkflowView(IServiceProvider serviceProvider)
            : base(serviceProvider)
        {
            panMessageFilter = new MapPanningMessageFilter();
            bInPan = false;
        }

        /// <summary>
        /// 绑定快捷键至各菜单消息
        /// 绑定的快捷键分别有 
        /// Ctrl+C 复制Activity到剪切板
        /// Ctrl+V 粘贴剪切板上的内容
        /// Ctrl+X 剪切所选的Activity到剪切板
        /// Del    删除
        /// Esc    退出Pan状态
        /// Ctrl+N 新建
        /// Ctrl+O 打开
        /// Ctrl+Shift+S 另存为
        /// Ctrl+S 保存
        /// Ctrl+P 打印
        /// Ctrl+Z 撤消
        /// Ctrl+Y 重做
        /// Ctrl+R 运行
        /// </summary>
        /// <param name="e"></param>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            // Starts from the incoming Handled value, so a key that no branch below matches keeps
            // whatever state it arrived with.
            bool bHandled = e.Handled;
            if (e.KeyCode == Keys.Escape)
            {
                // Escape only acts while pan mode is on. Outside pan mode it is passed on
                // untouched.
                if (bInPan)
                {
                    // Inside this branch the flip always yields false, so PanCommand removes the
                    // filter.
                    bInPan = !bInPan;
                    this.PanCommand(bInPan);
                    //if there are listeners...
                    if (this.PanStatusChanged != null)
                    {
                        //raise the event...
                        this.PanStatusChanged(this, new PanEventArgs(bInPan));
                    }
                    bHandled = true;
                }
            }
            else if (e.KeyCode == Keys.Delete)
            {
                bool bShowPrompt = false;
                int nSelNum = 0;
                Activity acDeleting = null;
                ISelectionService mSelectionSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
                if (mSelectionSvc != null && mSelectionSvc.SelectionCount > 0)
                {
                    // 不允许用户删除根节点
                    WorkflowOptionsManager mOptionsMgr = WorkflowOptionsManager.Instance;
                    IWorkflowOptions mOptions = mOptionsMgr.Options;
                    // The root is recognised by exact type equality with the configured workflow
                    // type.
                    Type tyWorkflowType = mOptions.WorkflowType;

                    // The selection is copied into an array before it is looped over.
                    ArrayList alActivitys = new ArrayList(mSelectionSvc.GetSelectedComponents());
                    object[] selComponents = alActivitys.ToArray();
                    foreach (object miComponent in selComponents)
                    {
                        // Only activities whose runtime type is not the root workflow type are
                        // counted. For example, selecting the root plus two child activities gives
                        // nSelNum 2 and the multi-item prompt. Selecting only the root leaves
                        // bShowPrompt false, so no dialog appears and Delete is not marked handled
                        // here.
                        if (miComponent is Activity &&
                            miComponent.GetType() != tyWorkflowType)
                        {
                            bShowPrompt = true;
                            ++nSelNum;
                            // Holds the last counted activity. It is only read when exactly one
                            // was counted, and then it is that activity.
                            acDeleting = miComponent as Activity;
                        }
                    }
                }

                if (bShowPrompt)
                {
                    string header = String.Empty;
                    string text = String.Empty;

                    // 替换掉Activity的DisplayName属性，改为Name属性
                    if (nSelNum == 1)
                    {
                        string sActName = acDeleting.Name;
                        Autodesk.Gis.Map.Workflow.ComponentModel.MapSequence mSeqActivity = acDeleting as Autodesk.Gis.Map.Workflow.ComponentModel.MapSequence;
                        if (mSeqActivity != null)
                        {
                            // For a MapSequence the prompt names the activity by its DisplayName;
                            // any other activity is named by Name.
                            sActName = mSeqActivity.DisplayName;
                        }

                        header = LocalizedStrings.GetString("DeleteActivityPromptHeader");
                        text = string.Format(LocalizedStrings.GetString("DeleteActivityPromptText"), sActName);
                    }
                    else
                    {
                        header = LocalizedStrings.GetString("DeleteMultiActivityPromptHeader");
                        text = LocalizedStrings.GetString("DeleteMultiActivityPromptText");
                    }

                    // Asks the user to confirm with Yes/No before anything is deleted. The
                    // standard Delete command runs only if the user answers Yes.
                    int iResult = SimpleUserInteracting.ShowTaskDialog(header, text,
                        TaskDialogIcon.Warning, TaskDialogCommonButtons.Yes | TaskDialogCommonButtons.No);

                    if (iResult == 6) //TaskDialogResult.Yes
                    {
                        this.InvokeStandardCommand(StandardCommands.Delete);
                    }

                    // The key is marked handled whether the user confirms or declines, and focus
                    // is taken back from the dialog.
                    bHandled = true;
                    this.Focus();
                }
            }
            else if (e.Control)
            {
                // Any key pressed with Ctrl comes here. A Ctrl combination that none of these
                // branches matches, such as Ctrl+F5, leaves bHandled unchanged and does not reach
                // the F5 branch below.
                if (e.KeyCode == Keys.C)
                {
                    // Copy, paste and cut go to the designer's menu command service rather than to
                    // host events.
                    this.InvokeStandardCommand(StandardCommands.Copy);
                    bHandled = true;
                }
                else if (e.KeyCode == Keys.V)
                {
                    this.InvokeStandardCommand(StandardCommands.Paste);
                    bHandled = true;
                }
                else if (e.KeyCode == Keys.X)
                {
                    this.InvokeStandardCommand(StandardCommands.Cut);
                    bHandled = true;
                }
                else if (e.KeyCode == Keys.N)
                {
                    if (CreateNewWorkflow != null)
                    {
                        CreateNewWorkflow(null, null);
                    }
                    bHandled = true;
                }
                else if (e.KeyCode == Keys.O)
                {
                    if (OpenWorkflow != null)
                    {
                        OpenWorkflow(null, null);
                    }
                    bHandled = true;
                }
                else if ((e.Shift == true) && e.KeyCode == Keys.S)
                {
                    if (SaveAsWorkflow != null)
                    {
                        SaveAsWorkflow(null, null);
                    }
                    bHandled = true;
                }
                else if (e.KeyCode == Keys.S)
                {
                    if (SaveWorkflow != null)
                    {
                        SaveWorkflow(null, null);
                    }
                    bHandled = true;
                }
                else if (e.KeyCode == Keys.P)
                {
                    if (PrintWorkflow != null)
                    {
                        PrintWorkflow(null, null);
                    }
                    bHandled = true;
                }
                else if (e.KeyCode == Keys.Z)
                {
                    if (UndoEditWorkflow != null)
                    {
                        UndoEditWorkflow(null, null);
                    }
                    bHandled = true;
                }
                else if (e.KeyCode == Keys.Y)
                {
                    if (RedoEditWorkflow != null)
                    {
                        RedoEditWorkflow(null, null);
                    }
                    bHandled = true;
                }
                else if (e.KeyCode == Keys.R)
                {
                    if (RunWorkflow != null)
                    {
                        RunWorkflow(null, null);
                    }
                    bHandled = true;
                }
                else if (e.KeyCode == Keys.T)
                {
                    // Ctrl+T and Ctrl+G raise the events that show the toolbox and the property
                    // grid.
                    if (ShowToolBox != null)
                    {
                        ShowToolBox(null, null);
                    }
                    bHandled = true;
                }
                else if (e.KeyCode == Keys.G)
                {
                    if (ShowPropertyGrid != null)
                    {
                        ShowPropertyGrid(null, null);
                    }
                    bHandled = true;
                }
            }
            else if (e.KeyCode == Keys.F5)
            {
                if (RefreshWorkflow != null)
                {
                    RefreshWorkflow(null, null);
                }
                bHandled = true;
            }

            // The result is written back before the base handler runs, and the base handler is
            // called for every key.
            e.Handled = bHandled;
            
            base.OnKeyDown(e);
            this.Focus();
        }

        /// <summary>
        /// Routes a command ID either to the local pan toggle or to the designer's menu command
        /// service.
        /// </summary>
        public void InvokeStandardCommand(CommandID cmd)
        {
            // Pan never reaches the menu service. It flips the flag, updates the filter and
            // notifies listeners, using the same sequence as the Escape branch.
            if (cmd == WorkflowMenuCommands.Pan)
            {
                bInPan = !bInPan;
                this.PanCommand(bInPan);
                //if there are listeners...
                if (this.PanStatusChanged != null)
                {
                    //raise the event...
                    this.PanStatusChanged(this, new PanEventArgs(bInPan));
                }
            }
            else
            {
                // If there is no menu command service, the command is silently ignored.
                IMenuCommandService menuSvc = this.GetService(typeof(IMenuCommandService)) as IMenuCommandService;
                if (menuSvc != null)
                {
                    try
                    {
                        // Any exception thrown while invoking the command is caught and discarded,
                        // so a failed command gives no feedback to the caller.
                        menuSvc.GlobalInvoke(cmd);
                    }
                    catch (Exception) { }
                }
            }
        }

        /// <summary>
        /// Enables or disables pan mode.
        /// </summary>
        private void PanCommand(bool bInPan)
        {
            // Adds the filter when entering pan mode and removes it when leaving, then returns
            // focus to the view.
            if (bInPan)
            {
                this.AddDesignerMessageFilter(panMessageFilter);
            }
            else
            {
                this.RemoveDesignerMessageFilter(panMessageFilter);
            }
            this.Focus();
        }
    }
}
