/*
 * Holds the ordered workspaces of a header section, together with their workspace configurations,
 * and copies workspaces into this collection. Clone and MigrateWorkspace first call
 * CloneWorkspaceObject, which settles name clashes and position. They then run helpers that copy
 * dockable windows, pop menus, toolbars, ribbon tabs, the quick access toolbar and plain
 * properties. Where a referenced item comes from the source's own non-enterprise menu group, the
 * helpers point the copy at this collection's customization section, reusing an item found by
 * alias or else cloning one with Rename. Both finish by updating the workspace configuration and
 * marking workspaces modified. SetDefaultWorkspace and SetDefaultWorkspaceByName move the default
 * flag among the listed workspaces.
 */
using System;
using System.Xml.Serialization;
using System.Globalization;

namespace Autodesk.AutoCAD.Customization
{
    [XmlType]
    public class WorkspaceCollection : CustomizationCollection
    {
        /// <summary>
        /// Created in both constructors and recreated in PostProcessCollection if it is found null;
        /// it is post-processed before the workspaces themselves.
        /// </summary>
        private WorkspaceConfigurationCollection m_workspaceConfigurations;

        // Constructor
        internal WorkspaceCollection() : base(null)
        {
            // The base receives a null owner here, and the configurations are built with whatever
            // Owner then returns.
            m_workspaceConfigurations = new WorkspaceConfigurationCollection(Owner);
        }

        internal WorkspaceCollection(HeaderSection Owner) : base(Owner)
        {
            // this.Owner reads the typed property, not the constructor parameter of the same name.
            m_workspaceConfigurations = new WorkspaceConfigurationCollection(this.Owner);
        }

        internal WorkspaceConfigurationCollection WorkspaceConfigurations
        {
            get { return m_workspaceConfigurations; }
        }

        /// <summary>
        /// Hides the base Owner behind a HeaderSection-typed view; the getter's cast throws
        /// InvalidCastException if the base owner is some other element type.
        /// </summary>
        [XmlIgnore]
        public new HeaderSection Owner
        {
            get { return (HeaderSection)base.Owner; }
            set { base.Owner = value; }
        }

        /// <summary>
        /// sets the default workspace
        /// </summary>
        public bool SetDefaultWorkspace(string elementId)
        {
            // Visits workspaces in order. A current default whose ElementID differs is cleared,
            // and a non-default match is set with the result becoming true. A match that is
            // already default returns true and ends the loop at that point. Example: A is default
            // and B is not; passing B's ID clears A, sets B and returns true. If no ID matches,
            // the visited default is cleared and false is returned.
            bool bRetVal = false;
            bool bEqual;
            foreach (Workspace workspace in List)
            {
                bEqual = (workspace.ElementID == elementId);

                if (workspace.DefaultWorkspace && !bEqual)
                {
                    // this guy isn't anymore
                    workspace.SerializedDefaultWorkspace = false;
                    continue;
                }
                else if (!workspace.DefaultWorkspace && bEqual != false)
                {
                    workspace.SerializedDefaultWorkspace = true;
                    bRetVal = true;
                    continue;
                }
                else if (workspace.DefaultWorkspace)
                {
                    if (bEqual)
                    {
                        bRetVal = true;
                        break;
                    }
                }
            }

            return (bRetVal);
        }

        /// <summary>
        /// sets the default workspace for a name
        /// </summary>
        public bool SetDefaultWorkspaceByName(string name)
        {
            // Same three-way walk as SetDefaultWorkspace, but the match is a case-insensitive
            // invariant-culture comparison of Name, so "drafting" matches "Drafting". If several
            // workspaces match by name, each non-default one is set.
            bool bRetVal = false;
            CultureInfo cInfo = System.Globalization.CultureInfo.InvariantCulture;
            bool bEqual;
            foreach (Workspace workspace in List)
            {
                bEqual = (0 == string.Compare(workspace.Name, name, true, cInfo));

                if (workspace.DefaultWorkspace && !bEqual)
                {
                    // this guy isn't anymore
                    workspace.SerializedDefaultWorkspace = false;
                    continue;
                }
                else if (!workspace.DefaultWorkspace && bEqual != false)
                {
                    workspace.SerializedDefaultWorkspace = true;
                    bRetVal = true;
                    continue;
                }
                else if (workspace.DefaultWorkspace)
                {
                    if (bEqual)
                    {
                        bRetVal = true;
                        break;
                    }
                }
            }

            return (bRetVal);
        }

        internal override void PostProcessCollection(CustomizationElement owner)
        {
            // The cast throws if the owner is not a HeaderSection. Owner is read only after this
            // base call, first for the configurations and then for each workspace.
            base.PostProcessCollection((HeaderSection)owner);

            // once in a while,
            // this guy is null        
            if (WorkspaceConfigurations == null)
                m_workspaceConfigurations = new WorkspaceConfigurationCollection(Owner);

            WorkspaceConfigurations.PostProcess(Owner);

            foreach (Workspace workspace in List)
            {
                // Each workspace is post-processed against the owner's customization section,
                // after the configurations.
                workspace.PostProcess(Owner.CustomizationSection);
            }
        }

        protected override void OnValidate(object value)
        {
            base.OnValidate(value);
            // Rejects anything that is not a Workspace, after the base checks, with a localized
            // InvalidCastException.
            if (!(value is Workspace))
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
        }

        // Add: appends a Workspace object
        public void Add(Workspace workspace)
        {
            // Outside parsing, adding a workspace that is already listed is a silent no-op; while
            // parsing, no duplicate check is made.
            if ((!CustomizationSection.IsParsing) && (Contains(workspace)))
                return;

            OnInsert(List.Count, workspace);
            List.Add(workspace);
        }

        // RemoveAt: removes a Workspace object
        public void Remove(int index)
        {
            // An index outside the list is left to the underlying list to reject.
            List.RemoveAt(index);
        }

        // Remove: removes a Workspace object
        public void Remove(Workspace Workspace)
        {
            // A workspace that is not in the list is ignored rather than reported.
            if (List.Contains(Workspace))
                List.Remove(Workspace);
        }

        // Item: returns or sets a Workspace object
        public Workspace this[int index]
        {
            get { return ((Workspace)List[index]); }
            set { List[index] = value; }
        }

        public void Insert(int index, Workspace value)
        {
            List.Insert(index, value);
        }

        // allow setting of owner
        protected override void OnInsertComplete(int idx, object o)
        {
            base.OnInsertComplete(idx, o);
            // After an insert, a Workspace gets Owner.Parent as its Parent, the header's parent
            // rather than the header; nothing is set when there is no owner.
            if (Owner != null)
            {
                if (o is Workspace)
                {
                    (o as Workspace).Parent = Owner.Parent;
                }
            }
        }

        public int IndexOf(Workspace value)
        {
            return (List.IndexOf(value));
        }

        public int IndexOfWorkspaceName(string workspaceName)
        {
            // Linear, case-insensitive scan by Name that returns the first match, or -1 when none
            // matches.
            int i, Cnt;
            for (i = 0, Cnt = this.List.Count; i < Cnt; i++)
            {
                if (Util.IsEqualNoCase(workspaceName, ((Workspace)this.List[i]).Name)) { return (i); }
            }

            return -1;
        }

        public bool Contains(Workspace value)
        {
            return (List.Contains(value));
        }

        public void CopyTo(Workspace[] array, int index)
        {
            List.CopyTo(array, index);
        }

        // Cloning....
        public CustomizationElement Clone(CustomizationElement source,
                                            CustomizationElement insertBefore,
                                            ref ContainerCloneAction action)
        {
            // The source must be a Workspace or InvalidCastException is thrown; an insertBefore
            // that is not a Workspace becomes null, so the copy is not repositioned.
            Workspace sourceW = source as Workspace;
            Workspace insertBeforeW = insertBefore as Workspace;
            if (sourceW == null)
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

            return (Clone(sourceW, insertBeforeW, ref action));
        }

        public Workspace MigrateWorkspace(Workspace sourceWorkspace, Workspace insertBefore,
                                                            ref ContainerCloneAction cAction)
        {
            // Same flow as Clone except for the ribbon and the QAT. Returns null when insertBefore
            // is given but is not in this collection.
            Workspace retObj = CloneWorkspaceObject(sourceWorkspace, insertBefore, ref cAction);

            if (retObj == null)
                return (null);

            CloneWorkspaceDockableWindows(sourceWorkspace, retObj);
            CloneWorkspacePopMenu(sourceWorkspace, retObj);
            CloneWorkspaceToolbar(sourceWorkspace, retObj);

            // copy ribbon
            retObj.WorkspaceRibbonRoot.Clear();

            // The ribbon is rebuilt from the source root in one constructor call, without the
            // per-tab alias lookup and cloning that CloneWorkspaceRibbon performs.
            new WSRibbonRoot(retObj, sourceWorkspace.WorkspaceRibbonRoot);

            // QAT
            if (sourceWorkspace.WorkspaceQuickAccessToolbar == null)
                retObj.WorkspaceQuickAccessToolbar = null;
            else
            {
                // The QAT is looked up in this collection's own section by the source's ToolbarId.
                // Only when a QuickAccessToolbar with that ID exists is the source reference
                // cloned and pointed at it; otherwise the copy gets no QAT.
                QuickAccessToolbar qat = this.Owner.CustomizationSection.getMenuObj(sourceWorkspace.WorkspaceQuickAccessToolbar.ToolbarId) as QuickAccessToolbar;
                if (qat != null)
                {
                    WorkspaceQuickAccessToolbar newQat = sourceWorkspace.WorkspaceQuickAccessToolbar.Clone();
                    newQat.MenuGroup = qat.CustomizationSection.MenuGroupName;
                    newQat.ToolbarId = qat.ElementID;
                    retObj.WorkspaceQuickAccessToolbar = newQat;
                }
                else
                {
                    retObj.WorkspaceQuickAccessToolbar = null;
                }
            }

            // copy properties & options
            CloneWorkspaceProperties(sourceWorkspace, retObj);

            // Runs only after every part has been copied, so the configuration update sees the
            // final name; Clone ends the same way.
            Owner.GetCUI().UpdateWorkspaceConfig(retObj.Name, true, false);

            Owner.CustomizationSection.SetWorkspacesAreModified();
            return (retObj);
        }

        public Workspace Clone(Workspace sourceWorkspace, Workspace insertBefore,
                                                            ref ContainerCloneAction cAction)
        {
            // The ribbon and QAT helpers used here find a matching local item by alias or clone
            // the underlying item into this menu group, instead of the direct copies used by
            // MigrateWorkspace.
            Workspace retObj = CloneWorkspaceObject(sourceWorkspace, insertBefore, ref cAction);

            if (retObj == null)
                return (null);

            CloneWorkspaceDockableWindows(sourceWorkspace, retObj);
            CloneWorkspacePopMenu(sourceWorkspace, retObj);
            CloneWorkspaceToolbar(sourceWorkspace, retObj);
            CloneWorkspaceRibbon(sourceWorkspace, retObj);
            CloneWorkspaceQAT(sourceWorkspace, retObj);

            // copy properties & options
            CloneWorkspaceProperties(sourceWorkspace, retObj);

            Owner.GetCUI().UpdateWorkspaceConfig(retObj.Name, true, false);

            Owner.CustomizationSection.SetWorkspacesAreModified();
            return (retObj);
        }

        protected static bool IsEnterpriseCUI(CustomizationSection cust)
        {
            // False whenever no host services are registered; otherwise compares the given section
            // with the host's enterprise file.
            return (CustomizationSection.HostServices != null && cust == CustomizationSection.HostServices.EnterpriseCUIFile());
        }

        protected Workspace CloneWorkspaceObject(Workspace sourceWorkspace, Workspace insertBefore,
                                                            ref ContainerCloneAction cAction)
        {
            // see if the new one is already there
            //  then they may have named it the same....
            int insertPos = -1;
            // insertPos is read before any removal, and a non-null insertBefore that is absent
            // aborts the whole copy with null.
            if (insertBefore != null)
            {
                insertPos = IndexOf(insertBefore);
                if (insertPos < 0) { return (null); }
            }

            Workspace retObj = null;
            bool bAdd = true;
            string name = sourceWorkspace.Name;
            int i;

            foreach (Workspace tempWorkspace in List)
            {
                // Name clashes are detected case-insensitively, so "Drafting" and "drafting" count
                // as the same workspace.
                if (Util.IsEqualNoCase(name, tempWorkspace.Name))
                {
                    bAdd = false;
                    break;
                }
            }

            // Without a clash, the new workspace is created with only the name; the caller's
            // helpers fill in its contents afterward.
            if (bAdd)
                retObj = new Workspace(Owner.Parent, name);
            else
            {
                switch (cAction)
                {
                    case ContainerCloneAction.Rename:
                        // Example: with "Drafting" and "<prefix>Drafting1" already present, i=1 is
                        // taken, i=2 is free, and the copy is named "<prefix>Drafting2", where the
                        // prefix is the localized CSTW_CopyOf resource.
                        i = 1;
                        while (bAdd == false)
                        {
                            name = LocalAPIResources.GetString("CSTW_CopyOf") + sourceWorkspace.Name + i.ToString();
                            bAdd = true;
                            foreach (Workspace tempWorkspace in List)
                            {
                                if (Util.IsEqualNoCase(name, tempWorkspace.Name))
                                {
                                    bAdd = false;
                                    break;
                                }
                            }
                            i++;
                        }

                        // Under Rename the copy is built from the source workspace itself and then
                        // given the free name.
                        retObj = new Workspace(Owner.Parent, sourceWorkspace);
                        retObj.Name = name;
                        break;
                    case ContainerCloneAction.Replace:
                        // Replace reuses the existing workspace of that name. Its pop menus and
                        // toolbars are cleared because those two helpers only append and would
                        // otherwise leave the old entries next to the new ones.
                        foreach (Workspace tempWorkspace in List)
                        {
                            if (Util.IsEqualNoCase(name, tempWorkspace.Name))
                            {
                                retObj = tempWorkspace;
                                break;
                            }
                        }
                        if (retObj == null)
                            throw new ArgumentNullException();

                        // clear items
                        retObj.WorkspacePopMenus.Clear();
                        retObj.WorkspaceToolbars.Clear();

                        break;
                    case ContainerCloneAction.Check:
                        // Check turns a name clash into DuplicateContainerException instead of
                        // making a copy.
                        throw new DuplicateContainerException();
                }
            }

            // Remove then Insert places retObj at insertBefore's old index. Example: [A, B] with
            // insertBefore B (index 1) and retObj absent gives [A, retObj, B]. If retObj sits
            // before insertBefore, as in [R, A, B], the removal shifts B down, so index 2 yields
            // [A, B, R].
            if (insertPos > -1)
            {
                // new guy removes, and old guy decrements
                Remove(retObj);
                Insert(insertPos, retObj);
            }

            return (retObj);
        }

        protected void CloneWorkspaceDockableWindows(Workspace sourceWorkspace, Workspace newWorkspace)
        {
            // Cleared first so the target ends up with exactly the source's windows; each
            // constructor call receives the target workspace, and the returned object is not kept.
            newWorkspace.DockableWindows.Clear();

            foreach (WorkspaceDockableWindow workspaceDockableWindow in sourceWorkspace.DockableWindows)
            {
                new WorkspaceDockableWindow(newWorkspace, workspaceDockableWindow);
            }
        }

        protected void CloneWorkspacePopMenu(Workspace sourceWorkspace, Workspace newWorkspace)
        {
            foreach (WorkspacePopMenu wspopmenu in sourceWorkspace.WorkspacePopMenus)
            {
                // The reference is copied first and keeps the source's menu group and ID unless
                // the conditions below send it to a local pop menu.
                WorkspacePopMenu wspm = new WorkspacePopMenu(newWorkspace, wspopmenu);
                // if it is a primary pop menu and from the current (primary) menu file, clone
                // it over; otherwise, leave it alone.
                if (wspopmenu.Display == WorkspaceItemDisplay.Primary && sourceWorkspace.CustomizationSection != null
                    && wspopmenu.MenuGroup == sourceWorkspace.CustomizationSection.MenuGroupName
                    && !IsEnterpriseCUI(sourceWorkspace.CustomizationSection))
                {
                    // The pop menu is looked up in the source's own section by its ID; if it is
                    // not found, the copied reference is left unchanged.
                    PopMenu sourcePopMenu = sourceWorkspace.CustomizationSection.getPopMenu(wspopmenu.PopMenuID);
                    if (sourcePopMenu != null)
                    {
                        PopMenu popmenu = null;
                        // see if a pop menu alias on the new ws matches the source pop menu
                        //  this will account for the fact that a data mgr will
                        //  generate a new element id but is an aliased pop menu
                        foreach (string alias in sourcePopMenu.Aliases)
                        {
                            // The first source alias that matches a pop menu in this collection's
                            // menu group wins, so an item that already exists locally is reused
                            // rather than duplicated.
                            popmenu = this.Owner.CustomizationSection.MenuGroup.PopMenus.FindPopWithAlias(alias);
                            if (popmenu != null) { break; }
                        }

                        ContainerCloneAction action = ContainerCloneAction.Rename;
                        if (popmenu == null)
                        {
                            // With no alias match, the pop menu is cloned into this menu group
                            // using Rename, so a name clash there produces a renamed copy instead
                            // of an exception.
                            popmenu = this.Owner.CustomizationSection.MenuGroup.PopMenus.Clone(sourcePopMenu, null, ref action);
                        }

                        // The reference is repointed to this section's menu group and to the local
                        // pop menu's ElementID.
                        wspm.MenuGroup = this.Owner.CustomizationSection.MenuGroupName;
                        wspm.PopMenuID = popmenu.ElementID;
                    }
                }
            }
        }


        protected void CloneWorkspaceToolbar(Workspace sourceWorkspace, Workspace newWorkspace)
        {
            foreach (WorkspaceToolbar wstoolbar in sourceWorkspace.WorkspaceToolbars)
            {
                WorkspaceToolbar wst = null;

                // Ordinal, case-sensitive substring test: any toolbar ID containing "ID_QAT" takes
                // the quick access branch instead.
                if (wstoolbar.ToolbarId.Contains("ID_QAT") == false)
                {
                    wst = new WorkspaceToolbar(newWorkspace, wstoolbar);
                    // if it is a primary toolbar and from the current (primary) menu file, clone
                    // it over; otherwise, leave it alone.
                    if (wstoolbar.Display == WorkspaceItemDisplay.Primary && sourceWorkspace.CustomizationSection != null
                        && wstoolbar.MenuGroup == sourceWorkspace.CustomizationSection.MenuGroupName
                        && !IsEnterpriseCUI(sourceWorkspace.CustomizationSection))
                    {
                        // A toolbar ID missing from the source menu group gives -1, which leaves
                        // sourceTB null and the copied reference unchanged.
                        int nTBindex = sourceWorkspace.CustomizationSection.MenuGroup.Toolbars.IndexOf(wstoolbar.ToolbarId);
                        Toolbar sourceTB = null;
                        if (nTBindex > -1) { sourceTB = sourceWorkspace.CustomizationSection.MenuGroup.Toolbars[nTBindex]; }

                        if (sourceTB != null)
                        {
                            Toolbar tb = null;
                            // see if an alias on the new ws matches the source toolbar
                            //  this will account for the fact that a data mgr will
                            //  generate a new element id but is an aliased toolbar
                            foreach (string alias in sourceTB.Aliases)
                            {
                                // Alias matching against this menu group's toolbars works as it
                                // does for pop menus.
                                tb = this.Owner.CustomizationSection.MenuGroup.Toolbars.FindToolbarWithAlias(alias);
                                if (tb != null) { break; }
                            }

                            ContainerCloneAction action = ContainerCloneAction.Rename;
                            if (tb == null)
                            {
                                // Toolbars get the same Rename fallback as pop menus, and the
                                // reference is then repointed to the local toolbar.
                                tb = this.Owner.CustomizationSection.MenuGroup.Toolbars.Clone(sourceTB, null, ref action);
                            }

                            wst.MenuGroup = this.Owner.CustomizationSection.MenuGroupName;
                            wst.ToolbarId = tb.ElementID;
                        }
                    }
                }
                else
                {
                    // create a new Quick Access Toolbar

                    // can we find a workspace toolbar. if we can, copy it 
                    //      if we can't, create one.
                    string sourceWorkspaceTbID = "ID_QAT" + newWorkspace.ElementID;

                    // The QAT toolbar ID is "ID_QAT" plus the new workspace's ElementID, so each
                    // target workspace gets its own toolbar in this section.
                    Toolbar qattb = null;
                    CustomizationSection wsCUI = Owner.CustomizationSection;
                    qattb = wsCUI.getToolbar(sourceWorkspaceTbID);
                    if (qattb == null)
                    {
                        // create one
                        qattb = new Toolbar(wsCUI.MenuGroup);
                        // A missing toolbar is created hidden in this menu group, with a single
                        // alias built from the new workspace's ElementID, and is then added to the
                        // toolbars.
                        qattb.Name = LocalAPIResources.GetString("TV_QAT");
                        qattb.ElementID = sourceWorkspaceTbID;
                        qattb.Aliases.Clear();
                        qattb.Aliases.Add("AC_QUICK_ACCESS_TOOLBAR_" + newWorkspace.ElementID);
                        qattb.ToolbarVisible = ToolbarVisible.hide;
                        wsCUI.CustomizationSection.MenuGroup.Toolbars.Add(qattb);
                    }

                    if (qattb != null)
                    {
                        // this will create the virtual tb object and configure it correctly
                        wsCUI.CreateWSToolbar(newWorkspace, qattb, wsCUI);

                        // now, try to migrate the data
                        wstoolbar.Display = WorkspaceItemDisplay.Primary;
                        // The toolbar named by the source reference is resolved in that
                        // reference's own section; if it is not found, no buttons are copied.
                        Toolbar tb = wstoolbar.CustomizationSection.getToolbar(wstoolbar.ToolbarId);
                        if (tb != null)
                        {
                            // copy buttons....
                            for (int i = 0; i < tb.ToolbarItems.Count; i++)
                            {
                                // Only ToolbarButton items are copied, each at its source index.
                                // Example: source items [button, flyout, button] give copies
                                // passed positions 0 and 2, while the flyout is skipped.
                                ToolbarItemBase tbib = tb.ToolbarItems[i];
                                if (tbib != null && tbib is ToolbarButton)
                                    new ToolbarButton(tbib as ToolbarButton, qattb, i);
                            }
                        }
                    }

                }
            }
        }

        protected void CloneWorkspaceRibbon(Workspace sourceWorkspace, Workspace newWorkspace)
        {
            WSRibbonRoot source = sourceWorkspace.WorkspaceRibbonRoot;
            WSRibbonRoot target = newWorkspace.WorkspaceRibbonRoot;
            // The target's ribbon is emptied so that only the tab references added below remain.
            target.Clear();

            foreach (WSRibbonTabSourceReference wstab in source.WorkspaceTabs)
            {
                WSRibbonTabSourceReference wst = null;

                // if it is a primary Ribbon tab and from the current (primary) menu file, clone
                // it over; otherwise, leave it alone.
                if (sourceWorkspace.CustomizationSection != null && wstab.MenuGroup == sourceWorkspace.CustomizationSection.MenuGroupName
                    && !IsEnterpriseCUI(sourceWorkspace.CustomizationSection))
                {
                    // A reference created here is never added if its tab can't be resolved,
                    // because continue skips the Add at the end of the loop.
                    wst = new WSRibbonTabSourceReference(target);

                    RibbonTabSource sourceTab = wstab.TabSource;
                    // The tab object held by the reference is preferred; its TabId is searched in
                    // the source ribbon only when that object is null.
                    if (sourceTab == null)
                        sourceTab = sourceWorkspace.CustomizationSection.MenuGroup.RibbonRoot.FindTab(wstab.TabId);
                    if (sourceTab == null)
                        continue;

                    RibbonTabSource tab = null;
                    // see if an alias on the new ws matches the source tab
                    //  this will account for the fact that a data mgr will
                    //  generate a new element id but is an aliased tab
                    foreach (string alias in sourceTab.Aliases)
                    {
                        // The first source alias that matches a tab in this section's ribbon is
                        // reused.
                        tab = this.Owner.CustomizationSection.MenuGroup.RibbonRoot.FindTabWithAlias(alias);
                        if (tab != null)
                        {
                            break;
                        }
                    }

                    ContainerCloneAction action = ContainerCloneAction.Rename;
                    if (tab == null)
                    {
                        // With no alias match, the tab is cloned into this ribbon with Rename.
                        tab = this.Owner.CustomizationSection.MenuGroup.RibbonRoot.RibbonTabSources.Clone(sourceTab, null, ref action) as RibbonTabSource;
                    }

                    // keep copy settings
                    wst.CopyFrom(wstab);

                    // update to new references
                    wst.MenuGroup = this.Owner.CustomizationSection.MenuGroupName;
                    // CopyFrom runs first, so these assignments replace the copied menu group, tab
                    // and tab ID with the local ones.
                    wst.TabSource = tab;
                    wst.TabId = tab.ElementID;

                    // save the panel ids for any custom panels before renaming them
                    System.Collections.Specialized.StringDictionary customPanelMapping = new System.Collections.Specialized.StringDictionary();
                    // Assumes the local tab's items are in the same order as the source, up to the
                    // shorter of the two. Position idx is used to pair old and new panel IDs.
                    for (int idx = 0; idx < sourceTab.Items.Count && idx < tab.Items.Count; ++idx)
                    {
                        // Example: source panels [P1, P2, P3] against local panels [P1, Q2] give
                        // the mapping {P2→Q2}; P3 has no partner and stays unmapped.
                        // StringDictionary keys are case-insensitive.
                        string oldPanelId = sourceTab.Items[idx].PanelId;
                        string newPanelId = tab.Items[idx].PanelId;
                        if (String.CompareOrdinal(oldPanelId, newPanelId) != 0)
                        {
                            customPanelMapping[oldPanelId] = newPanelId;
                        }
                    }

                    // update the Panel IDs in the workspace to match the new tab
                    foreach (WSRibbonPanelSourceReference panel in wst.Panels)
                    {
                        // Only panel references whose ID was remapped are changed; all others keep
                        // the IDs copied from the source.
                        if (customPanelMapping.ContainsKey(panel.PanelId))
                        {
                            panel.PanelId = customPanelMapping[panel.PanelId];
                        }
                    }
                }
                else
                {
                    // Tabs from another menu group or from the enterprise file are copied
                    // unchanged, still pointing at their original source.
                    wst = new WSRibbonTabSourceReference(target);
                    // keep copy settings
                    wst.CopyFrom(wstab);
                }

                target.WorkspaceTabs.Add(wst);
            }
        }

        protected void CloneWorkspaceQAT(Workspace sourceWorkspace, Workspace newWorkspace)
        {
            // clear out QAT if none.
            if (sourceWorkspace.WorkspaceQuickAccessToolbar == null)
            {
                // Clearing the target's QAT keeps a replaced workspace from retaining a QAT that
                // the source does not have.
                newWorkspace.WorkspaceQuickAccessToolbar = null;
                return;
            }

            // The copy starts with the source's references; the early return below keeps them as
            // they are when the source QAT cannot be found.
            WorkspaceQuickAccessToolbar wst = new WorkspaceQuickAccessToolbar(newWorkspace, sourceWorkspace.WorkspaceQuickAccessToolbar);
            if (sourceWorkspace.CustomizationSection != null && sourceWorkspace.WorkspaceQuickAccessToolbar.MenuGroup == sourceWorkspace.CustomizationSection.MenuGroupName
                && !IsEnterpriseCUI(sourceWorkspace.CustomizationSection))
            {
                int index = sourceWorkspace.CustomizationSection.MenuGroup.QuickAccessToolbars.IndexOf(sourceWorkspace.WorkspaceQuickAccessToolbar.ToolbarId);
                QuickAccessToolbar sourceQAT = null;
                if (index > -1) { sourceQAT = sourceWorkspace.CustomizationSection.MenuGroup.QuickAccessToolbars[index]; }

                if (sourceQAT == null) { return; }

                QuickAccessToolbar qat = null;
                // see if an alias on the new ws matches the source qat
                //  this will account for the fact that a data mgr will
                //  generate a new element id but is an aliased qat
                foreach (string alias in sourceQAT.Aliases)
                {
                    // The first source alias that matches a QAT in this menu group is reused;
                    // otherwise CloneQuickAccessToolbar makes a renamed copy.
                    qat = this.Owner.CustomizationSection.MenuGroup.QuickAccessToolbars.FindToolbarWithAlias(alias);
                    if (qat != null) { break; }
                }

                ContainerCloneAction action = ContainerCloneAction.Rename;
                if (qat == null)
                {
                    qat = this.Owner.CustomizationSection.MenuGroup.QuickAccessToolbars.CloneQuickAccessToolbar(sourceQAT, null, ref action);
                }

                wst.MenuGroup = this.Owner.CustomizationSection.MenuGroupName;
                // The reference is repointed to this section's menu group and to the local QAT's
                // ElementID.
                wst.ToolbarId = qat.ElementID;
            }
        }

        protected void CloneWorkspaceProperties(Workspace sourceWorkspace, Workspace newWorkspace)
        {
            // Runs last in both copy paths, so these nine source values override whatever the
            // Workspace constructor set on the new workspace.
            newWorkspace.ScreenMenus = sourceWorkspace.ScreenMenus;
            newWorkspace.ScrollBars = sourceWorkspace.ScrollBars;
            newWorkspace.LayoutModelTabs = sourceWorkspace.LayoutModelTabs;
            newWorkspace.StartOn = sourceWorkspace.StartOn;
            newWorkspace.StatusBar = sourceWorkspace.StatusBar;
            newWorkspace.NavigationBar = sourceWorkspace.NavigationBar;
            newWorkspace.MenuBar = sourceWorkspace.MenuBar;
            newWorkspace.Description = sourceWorkspace.Description;
            newWorkspace.Script = sourceWorkspace.Script;
        }
    }
}
