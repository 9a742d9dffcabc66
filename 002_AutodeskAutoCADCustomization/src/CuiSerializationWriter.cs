namespace Autodesk.AutoCAD.Customization 
{
	using System.Text;
	using System.Xml.Serialization;
	using System.Collections.Specialized;
	using System.ComponentModel;
	using System.Collections;
	using System.Drawing;
	using System;
	using System.Xml;
	using System.IO;
	using System.Windows;

    internal class CuiSerializationWriter : System.Xml.Serialization.XmlSerializationWriter 
    {
        internal bool _writingObjectTypeWithSubtypes=false;

        public bool WriteFullContents { get; set; }

        public CuiSerializationWriter(bool menuPackageIO)
        {
            WriteFullContents = !menuPackageIO;
        }

        public void Write_GenericRootElement(object o, string rootElemName)
        {
            WriteStartDocument();
            try
            {
                Writer.WriteComment(LocalAPIResources.GetString("Cui_edit_warning"));
            }
            catch (IOException)
            {
                StringBuilder cuiCommentStr = new StringBuilder(420);
                cuiCommentStr.AppendLine("Warning! Do not edit the contents of this file.");
                cuiCommentStr.AppendLine("If you attempt to edit this file using an XML editor, you could lose");
                cuiCommentStr.AppendLine("customization and migration functionality. If you need to change");
                cuiCommentStr.AppendLine("information in the customization file, use the Customize User Interface");
                cuiCommentStr.AppendLine("dialog in the product.");
                cuiCommentStr.AppendLine("To access the Customize User  dialog, click the Tools menu,");
                cuiCommentStr.AppendLine("Customization panel, User Interface button, or enter CUI on the command line.");
                Writer.WriteComment(cuiCommentStr.ToString());
            }

            if (o == null)
            {
                WriteEmptyTag(CUIParser.id_CustSection, null);
                return;
            }

            TopLevelElement();
            if (o is CustomizationSection || rootElemName == null)
            {
                Write1_CustSection(CUIParser.id_CustSection, null, (CustomizationSection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_WorkspaceRoot)
            {
                Write8_WorkspaceRoot(CUIParser.id_WorkspaceRoot, null, (WorkspaceCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_MenuGroup)
            {
                Write23_MenuGroup(CUIParser.id_MenuGroup, null, (MenuGroup)o, false, false);
            }
            else if (rootElemName == CUIParser.id_AcceleratorRoot)
            {
                Write30_AcceleratorRoot(CUIParser.id_AcceleratorRoot, null, (AcceleratorCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_OverrideRoot)
            {
                Write37_OverrideRoot(CUIParser.id_OverrideRoot, null, (TemporaryOverrideCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_MouseButtonRoot)
            {
                Write41_ButtonRoot(CUIParser.id_MouseButtonRoot, null, (ButtonGroupCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_DigitizerButtonRoot)
            {
                Write41_ButtonRoot(CUIParser.id_DigitizerButtonRoot, null, (ButtonGroupCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_PopMenuRoot)
            {
                Write44_PopMenuRoot(CUIParser.id_PopMenuRoot, null, (PopMenuCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_ToolbarRoot)
            {
                Write48_ToolbarRoot(CUIParser.id_ToolbarRoot, null, (ToolbarCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_ScreenMenuRoot)
            {
                Write55_ScreenMenuRoot(CUIParser.id_ScreenMenuRoot, null, (ScreenMenuCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_ImageMenuRoot)
            {
                Write58_ImageMenuRoot(CUIParser.id_ImageMenuRoot, null, (ImageMenuCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_TabletMenuRoot)
            {
                Write61_TabletMenuRoot(CUIParser.id_TabletMenuRoot, null, (TabletMenuCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_DoubleClickRoot)
            {
                Write_DoubleClickRoot(CUIParser.id_DoubleClickRoot, null, (DoubleClickCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_ToolPanelRoot)
            {
                Write_ToolPanelRoot(CUIParser.id_ToolPanelRoot, null, (ToolPanelCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_PanelSetRoot)
            {
                Write_PanelSetRoot(CUIParser.id_PanelSetRoot, null, (PanelSetCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_QuickPropertiesRoot)
            {
                Write_QuickPropertiesRoot(CUIParser.id_QuickPropertiesRoot, null, (ObjectTypeCollection)o, false, false);   
            }
            else if (rootElemName == CUIParser.id_RolloverTooltipRoot)
            {
                Write_QuickPropertiesRoot(CUIParser.id_RolloverTooltipRoot, null, (ObjectTypeCollection)o, false, false);
            }
            else if (rootElemName == CUIParser.id_RibbonRoot)
            {
                Write_RibbonRoot(CUIParser.id_RibbonRoot, (RibbonRoot)o);
            }
            else if (rootElemName == CUIParser.id_QuickAccessToolbarRoot)
            {
                Write_QuickAccessToolbarRoot(CUIParser.id_QuickAccessToolbarRoot, null, (QuickAccessToolbarCollection)o, false, false);   
            }
            else if (rootElemName == CUIParser.id_LSPFiles)
            {
                Write_LSPFiles(CUIParser.id_LSPFiles, null, (LspFileCollection)o, false, false);    
            }
            else
            {
                throw CreateUnknownTypeException(o);
            }
        }
        
        void Write1_CustSection(string n, string ns, CustomizationSection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(CustomizationSection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("CustSection", null);
            Write3_FileVersion("FileVersion", null, o.FileVersionInternal, false, false);
            Write5_Header("Header", null, o.HeaderSection, false, false);
            if (WriteFullContents)
                Write23_MenuGroup("MenuGroup", null, o.MenuGroup, false, false);
            WriteEndElement(o);
        }

        void Write3_Revision(string n, string ns, Revision o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(Revision)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ModifiedRev", null);
            WriteAttribute("MajorVersion", "", System.Xml.XmlConvert.ToString(o.SerializedMajorVersion));
            WriteAttribute("MinorVersion", "", System.Xml.XmlConvert.ToString(o.SerializedMinorVersion));
            WriteAttribute("UserVersion", "", System.Xml.XmlConvert.ToString(o.SerializedUserVersion));
            WriteEndElement(o);
        }

        void Write3_FileVersion(string n, string ns, FileVersion o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(FileVersion)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("FileVersion", null);
            WriteAttribute("MajorVersion", "", System.Xml.XmlConvert.ToString(o.SerializedMajorVersion));
            WriteAttribute("MinorVersion", "", System.Xml.XmlConvert.ToString(o.SerializedMinorVersion));
            WriteAttribute("IncrementalVersion", "", System.Xml.XmlConvert.ToString(o.SerializedIncrementalVersion));
            WriteAttribute("UserVersion", "", System.Xml.XmlConvert.ToString(o.SerializedUserVersion));
            WriteEndElement(o);
        }

        void Write5_Header(string n, string ns, HeaderSection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(HeaderSection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("Header", null);
            if (o.FileReferences != null)
            {
                Write_FileReferences("FileReferences", null, o.FileReferences, false, false);
            }
            Write6_CommonConfiguration("CommonConfiguration", null, o.CommonConfiguration, false, false);
            if (WriteFullContents)
                Write8_WorkspaceRoot("WorkspaceRoot", null, o.Workspaces, false, false);
            WriteEndElement(o);
        }

        void Write_FileReferences(string n, string ns, FileReferences o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                System.Type t = o.GetType();
                if (t != typeof(FileReferences))
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType("FileReferences", null);
            if(o.ToolTipFileReferences != null)
            {
                Write_ToolTipFileReferences("ToolTipFileReferences",null, o.ToolTipFileReferences, false, false);
            }
            WriteEndElement(o);
        }

        void Write_ToolTipFileReferences(string n, string ns, ToolTipFileReferences o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                System.Type t = o.GetType();
                if (t != typeof(ToolTipFileReferences))
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType("ToolTipFileReferences", null);
            if (o.ContentSources != null)
            {
                WriteToolTipDefaultContentSources("ContentSources",null,o.ContentSources, false, false);
            }
            WriteEndElement(o);
        }

        void WriteToolTipDefaultContentSources(string n, string ns, ToolTipDefaultContentSources o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                System.Type t = o.GetType();
                if (t != typeof(ToolTipDefaultContentSources))
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType("ContentSources", null);
            foreach (string contentSource in o.ContentSources)
            {
                WriteElementString("ContentSource", null, contentSource);
            }
            WriteEndElement(o);
        }

        void Write6_CommonConfiguration(string n, string ns, CommonConfiguration o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(CommonConfiguration)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("CommonConfiguration", null);
            Write7_CommonItems("CommonItems", null, o.CommonItems, false, false);
            WriteEndElement(o);
        }

        void Write7_CommonItems(string n, string ns, CommonItems o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(CommonItems)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("CommonItems", null);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);

            PartialCuiFileCollection partialMenuFiles = o.PartialMenuCollection;
            if (partialMenuFiles != null)
            {
                //Let's see if some partial menus are in support folders path settings. If yes, save only the file name, not the fullpath.
                for (int i = 0; i < partialMenuFiles.Count; i++)
                {
                    string fullpath = partialMenuFiles[i];
                    string shortFileName = System.IO.Path.GetFileName(fullpath);
                    string foundPath=null;
                    if (CustomizationSection.HostServices != null)
                    {
                        foundPath = CustomizationSection.HostServices.FindFile(shortFileName);
                    }
                    if (foundPath != null && String.Equals(foundPath, fullpath, StringComparison.OrdinalIgnoreCase))
                    {
                        fullpath = shortFileName;
                    }
                    WriteElementString("PartialMenuFile", null, fullpath);
                }
            }
            WriteEndElement(o);
        }
        
        void Write8_WorkspaceRoot(string n, string ns, WorkspaceCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(WorkspaceCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("WorkspaceRoot", null);
            Write9_WorkspaceConfigRoot("WorkspaceConfigRoot", null, o.WorkspaceConfigurations, false, false);
            foreach (Workspace workspace in o)
            {
                Write12_Workspace("Workspace", null, workspace, false, false);
            }
            WriteEndElement(o);
        }
        
        void Write9_WorkspaceConfigRoot(string n, string ns, WorkspaceConfigurationCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(WorkspaceConfigurationCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("WorkspaceConfigRoot", null);
            ArrayList a = o.WorkspaceConfigs;
            if (a != null)
            {
                for (int i = 0; i < a.Count; i++)
                {
                    Write10_WorkspaceConfig("WorkspaceConfig", null, (WorkspaceConfig)a[i], false, false);
                }
            }
            WriteEndElement(o);
        }
        
        void Write10_WorkspaceConfig(string n, string ns, WorkspaceConfig o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(WorkspaceConfig)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("WorkspaceConfig", null);
            WriteAttribute("Display", "", System.Xml.XmlConvert.ToString(o.Display));
            WriteAttribute("myWorkspace", "", System.Xml.XmlConvert.ToString(o.myWorkspace));
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            WriteEndElement(o);
        }
        
        void Write11_XlateString(string n, string ns, XlateString o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(XlateString)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("XlateString", null);
            WriteAttribute("xlate", "", System.Xml.XmlConvert.ToString(o.xlate));
            WriteAttribute("UID", "", o.UID);
            WriteValue(o.Text);
            WriteEndElement(o);
        }
        
        void Write12_Workspace(string n, string ns, Workspace o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(Workspace)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("Workspace", null);
            WriteAttribute("StartOn", "", Write65_ModelLayoutIgnoreToggle(o.StartOn));
            WriteAttribute("ScrollBars", "", Write22_OnOffIgnoreToggle(o.ScrollBars));
            WriteAttribute("ScreenMenus", "", Write22_OnOffIgnoreToggle(o.ScreenMenus));
            WriteAttribute("StatusBar", "", Write_ApplicationAndDrawingStatusBarsToggle(o.StatusBar));
            WriteAttribute("NavigationBar", "", Write22_OnOffIgnoreToggle(o.NavigationBar));
            WriteAttribute("MenuBar", "", Write_MenuBarToggle(o.MenuBar));
            WriteAttribute("LayoutModelTabs", "", Write22_OnOffIgnoreToggle(o.LayoutModelTabs));
           
            if (o.SerializedDefaultWorkspace) 
                WriteAttribute("DefaultWorkspace", "", System.Xml.XmlConvert.ToString(o.SerializedDefaultWorkspace));

            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("Script", "", o.Script);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            Write11_XlateString("Description", null, o.SerializedDescription, false, false);
            Write13_WSPopRoot("WSPopRoot", null, o.WorkspacePopMenus, false, false);
            Write15_WSToolbarRoot("WSToolbarRoot", null, o.WorkspaceToolbars, false, false);
            Write_WSQuickAccessToolbarRoot("WSQuickAccessToolbarRoot", null, o.WorkspaceQuickAccessToolbar, false, false);
            Write18_WSESWRoot("WSESWRoot", null, o.DockableWindows, false, false);
            Write_WSRibbonRoot("WSRibbonRoot", null, o.WorkspaceRibbonRoot, false, false);
            WriteEndElement(o);
        }
        
        void Write13_WSPopRoot(string n, string ns, WorkspacePopMenuCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(WorkspacePopMenuCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("WSPopRoot", null);
            foreach (WorkspacePopMenu workspacePopMenu in o)
            {
                Write14_WSPop("WSPop", null, workspacePopMenu, false, false);
            }
            WriteEndElement(o);
        }
        
        void Write14_WSPop(string n, string ns, WorkspacePopMenu o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(WorkspacePopMenu)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("WSPop", null);
            WriteAttribute("MenuGroup", "", o.MenuGroup);
            WriteAttribute("pUID", "", o.PopMenuID);
            WriteAttribute("RevisionLabel", "", o.RevisionLabel);
            WriteAttribute("Display", "", System.Xml.XmlConvert.ToString(o.Display));
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }
        
        void Write15_WSToolbarRoot(string n, string ns, WorkspaceToolbarCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(WorkspaceToolbarCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("WSToolbarRoot", null);
            foreach (WorkspaceToolbar workspaceToolbar in o)
            {
                Write16_WSToolbar("WSToolbar", null, workspaceToolbar, false, false);
            }
            WriteEndElement(o);
        }
        
        void Write16_WSToolbar(string n, string ns, WorkspaceToolbar o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(WorkspaceToolbar)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("WSToolbar", null);
            WriteAttribute("MenuGroup", "", o.MenuGroup);
            WriteAttribute("pUID", "", o.ToolbarId);
            WriteAttribute("RevisionLabel", "", o.RevisionLabel);
            WriteAttribute("Display", "", System.Xml.XmlConvert.ToString(o.Display));
            WriteAttribute("ToolbarOrient", "", Write17_ToolbarOrient(o.ToolbarOrient));
            WriteAttribute("xval", "", System.Xml.XmlConvert.ToString(o.XCoordinate));
            WriteAttribute("yval", "", System.Xml.XmlConvert.ToString(o.YCoordinate));
            WriteAttribute("rows", "", System.Xml.XmlConvert.ToString(o.Rows));
            WriteAttribute("dockrow", "", System.Xml.XmlConvert.ToString(o.DockRow));
            WriteAttribute("dockcolumn", "", System.Xml.XmlConvert.ToString(o.DockColumn));
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }
        
        string Write17_ToolbarOrient(ToolbarOrient v) 
        {
            string s = null;
            switch (v) 
            {
                case ToolbarOrient.floating: s = @"floating"; break;
                case ToolbarOrient.top: s = @"top"; break;
                case ToolbarOrient.bottom: s = @"bottom"; break;
                case ToolbarOrient.left: s = @"left"; break;
                case ToolbarOrient.right: s = @"right"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        string Write17_ESWOrient(DockableWindowOrient v) 
        {
            string s = null;
            switch (v) 
            {
                case DockableWindowOrient.floating: s = @"floating"; break;
                case DockableWindowOrient.top: s = @"top"; break;
                case DockableWindowOrient.bottom: s = @"bottom"; break;
                case DockableWindowOrient.left: s = @"left"; break;
                case DockableWindowOrient.right: s = @"right"; break;
                case DockableWindowOrient.ignore: s = @"ignore"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }
        
        void Write18_WSESWRoot(string n, string ns, WorkspaceDockableWindowCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(WorkspaceDockableWindowCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("WSESWRoot", null);
            WriteAttribute("Name", "", o.Name);
            foreach (WorkspaceDockableWindow workspaceDockableWindow in o)
            {
                Write19_WSESW("WSESW", null, workspaceDockableWindow, false, false);
            }
            WriteEndElement(o);
        }
        
        void Write19_WSESW(string n, string ns, WorkspaceDockableWindow o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(WorkspaceDockableWindow)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("WSESW", null);
            WriteAttribute("Display", "", Write21_YesNoIgnoreToggle(o.Display));
            WriteAttribute("DockFloat", "", Write20_DockedFloatingIgnoreToggle(o.DockFloat));
            WriteAttribute("Orientation", "", Write17_ESWOrient(o.Orientation));
            WriteAttribute("AllowDock", "", Write21_YesNoIgnoreToggle(o.AllowDock));
            WriteAttribute("AutoHide", "", Write22_OnOffIgnoreToggle(o.AutoHide));
            WriteAttribute("UseTransparency", "", Write21_YesNoIgnoreToggle(o.UseTransparency));
            
            if (o.TransparencyAmount != 0)
                WriteAttribute("TransparencyAmount", "", System.Xml.XmlConvert.ToString(o.TransparencyAmount));

            WriteAttribute("xval", "", System.Xml.XmlConvert.ToString(o.XCoordinate));
            WriteAttribute("yval", "", System.Xml.XmlConvert.ToString(o.YCoordinate));
            WriteAttribute("Height", "", System.Xml.XmlConvert.ToString(o.Height));
            WriteAttribute("Width", "", System.Xml.XmlConvert.ToString(o.Width));
            WriteAttribute("dockxval", "", System.Xml.XmlConvert.ToString(o.DockColumn));
            WriteAttribute("dockyval", "", System.Xml.XmlConvert.ToString(o.DockRow));
            WriteAttribute("dockwidth", "", System.Xml.XmlConvert.ToString(o.DockWidth));
            WriteAttribute("dockheight", "", System.Xml.XmlConvert.ToString(o.DockHeight));
            WriteAttribute("DefaultGroup", "", o.DefaultGroup);
            WriteAttribute("ClassName", "", o.ClassName);
            WriteAttribute("CommandName", "", o.CommandName);
            WriteAttribute("CommandPosition", "", System.Xml.XmlConvert.ToString(o.CommandPosition));
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            WriteEndElement(o);
        }
        
        string Write20_DockedFloatingIgnoreToggle(DockedFloatingIgnoreToggle v) 
        {
            string s = null;
            switch (v) 
            {
                case DockedFloatingIgnoreToggle.docked: s = @"docked"; break;
                case DockedFloatingIgnoreToggle.floating: s = @"floating"; break;
                case DockedFloatingIgnoreToggle.ignore: s = @"ignore"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }
        
        string Write21_YesNoIgnoreToggle(YesNoIgnoreToggle v) 
        {
            string s = null;
            switch (v) 
            {
                case YesNoIgnoreToggle.yes: s = @"yes"; break;
                case YesNoIgnoreToggle.no: s = @"no"; break;
                case YesNoIgnoreToggle.ignore: s = @"ignore"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }
        
        string Write22_OnOffIgnoreToggle(OnOffIgnoreToggle v) 
        {
            string s = null;
            switch (v) 
            {
                case OnOffIgnoreToggle.on: s = @"on"; break;
                case OnOffIgnoreToggle.off: s = @"off"; break;
                case OnOffIgnoreToggle.ignore: s = @"ignore"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }
        
        string Write_ApplicationAndDrawingStatusBarsToggle(ApplicationAndDrawingStatusBarsToggle v) 
        {
            string s = null;
            switch (v) 
            {
                case ApplicationAndDrawingStatusBarsToggle.AllOff: s = @"AllOff"; break;
                case ApplicationAndDrawingStatusBarsToggle.ApplicationOnly: s = @"ApplicationOnly"; break;
                case ApplicationAndDrawingStatusBarsToggle.AllOn: s = @"AllOn"; break;
                case ApplicationAndDrawingStatusBarsToggle.DrawingStatusBarOnly: s = @"DrawingStatusBarOnly"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }
        
        string Write_MenuBarToggle(MenuBarToggle v) 
        {
            string s = null;
            switch (v) 
            {
                case MenuBarToggle.on: s = @"on"; break;
                case MenuBarToggle.off: s = @"off"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }
        
        void Write23_MenuGroup(string n, string ns, MenuGroup o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(MenuGroup)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("MenuGroup", null);
            WriteAttribute("Name", "", o.Name);
            if (o.DisplayName != null)
                WriteAttribute("DisplayName", "", o.DisplayName);
            MacroGroupCollection a1 = o.MacroGroups;
            if (a1 != null)
            {
                for (int i = 0; i < a1.Count; i++)
                {
                    Write24_MacroGroup("MacroGroup", null, ((MacroGroup)a1[i]), false, false);
                }
            }
            if (WriteFullContents)
                Write29_MenuRoot("MenuRoot", null, o, false, false);
            WriteEndElement(o);
        }
        
        void Write24_MacroGroup(string n, string ns, MacroGroup o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(MacroGroup)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("MacroGroup", null);
            WriteAttribute("Name", "", o.Name);
            WriteAttribute("Citizen", "", o.Citizen);
            MenuMacroCollection a = o.MenuMacros;
            if (a != null)
            {
                for (int i = 0; i < a.Count; i++)
                {
                    Write25_MenuMacro("MenuMacro", null, ((MenuMacro)a[i]), false, false);
                }
            }
            WriteEndElement(o);
        }
        
        void Write25_MenuMacro(string n, string ns, MenuMacro o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(MenuMacro)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("MenuMacro", null);
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            MacroCollection a = o.Macros;
            if (a != null)
            {
                for (int i = 0; i < a.Count; i++)
                {
                    Write26_Macro("Macro", null, ((Macro)a[i]), false, false);
                }
            }
            WriteEndElement(o);
        }
        
        void Write26_Macro(string n, string ns, Macro o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(Macro)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("Macro", null);
            WriteAttribute("type", "", Write28_MacroType(o.type));
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);

            StringCollection a1 = o.Tags;
            if (a1 != null)
            {
                for (int i = 0; i < a1.Count; i++)
                {
                    WriteElementString("Tags", null, a1[i]);
                }
            }
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            WriteElementString("Command", null, o.Command);
            Write11_XlateString("HelpString", null, o.SerializedHelpString, false, false);
            WriteImage("SmallImage", null, o.SmallImage, false, false);
            WriteImage("LargeImage", null, o.LargeImage, false, false);
            Write11_XlateString("CLICommand", null, o.SerializedCLICommand, false, false);
            Write_ToolTip("ToolTip", null, o.ToolTip, false, false);
            WriteEndElement(o);
        }

        private void WriteImage(string n, string ns, string imageName, bool isNullable, bool needType)
        {
            if(imageName == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            
            WriteStartElement(n, ns);
            
            if (needType)
                WriteXsiType("Image", null);
            
            WriteAttribute("Name", "", imageName);
            WriteEndElement();

        }

        void Write_ToolTip(string n, string ns, ToolTip tooltip, bool isNullable, bool needType)
        {
            if (tooltip == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = tooltip.GetType();
                if (t != typeof(ToolTip))
                    throw CreateUnknownTypeException(tooltip);
            }
            //If the Tooltip has no content, don't save
            if (!tooltip.HasContent)
                return;
            WriteStartElement(n, ns, tooltip);
            if (needType)
                WriteXsiType("ToolTip", null);
            if (tooltip.HasCommandName)
                WriteAttribute("CommandName","",tooltip.CommandName);
            if (tooltip.HasEnableHelp)
                WriteAttribute("EnableHelp", "", System.Xml.XmlConvert.ToString(tooltip.EnableHelp));
            if (tooltip.HasHelpSource)
                WriteAttribute("HelpSource","",tooltip.HelpSource);
            if(tooltip.HasHelpTopic)
                WriteAttribute("HelpTopic", "", tooltip.HelpTopic);
            if (tooltip.HasBasicContent)
            {
                Write11_XlateString("BasicContent", "", tooltip.SerializedBasicContent, false, false);
            }
            Write_ExtendedContent("ExtendedContent", "", tooltip.ExtendedContent,false,false);
            WriteEndElement(tooltip);
        }

        void Write_ExtendedContent(string n, string ns, ToolTipContent o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t != typeof(ToolTipContent))
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns);
            if (needType)
                WriteXsiType("ExtendedContent", null);
            WriteAttribute("UriSource","",o.UriSource);
            WriteAttribute("SourceKey", "", o.SourceKey);
            WriteEndElement();
        }
        
        string Write28_MacroType(MacroType v) 
        {
            string s = null;
            switch (v) 
            {
                case MacroType.Any: s = @"Any"; break;
                case MacroType.File: s = @"File"; break;
                case MacroType.Edit: s = @"Edit"; break;
                case MacroType.View: s = @"View"; break;
                case MacroType.Insert: s = @"Insert"; break;
                case MacroType.Format: s = @"Format"; break;
                case MacroType.Tools: s = @"Tools"; break;
                case MacroType.Draw: s = @"Draw"; break;
                case MacroType.Dimension: s = @"Dimension"; break;
                case MacroType.Modify: s = @"Modify"; break;
                case MacroType.Window: s = @"Window"; break;
                case MacroType.Help: s = @"Help"; break;
                case MacroType.Overrides: s = @"Overrides"; break;
                case MacroType.Legacy: s = @"Legacy"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }
        
        void Write29_MenuRoot(string n, string ns, MenuGroup o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(MenuGroup)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns);
            if (needType) 
                WriteXsiType("MenuRoot", null);
            Write30_AcceleratorRoot("AcceleratorRoot", null, o.Accelerators, false, false);
            Write37_OverrideRoot("OverrideRoot", null, o.TemporaryOverrides, false, false);
            Write41_ButtonRoot("MouseButtonRoot", null, o.MouseButtons, false, false);
            Write41_ButtonRoot("DigitizerButtonRoot", null, o.DigitizerButtons, false, false);
            Write44_PopMenuRoot("PopMenuRoot", null, o.PopMenus, false, false);
            Write48_ToolbarRoot("ToolbarRoot", null, o.Toolbars, false, false);
            Write55_ScreenMenuRoot("ScreenMenuRoot", null, o.ScreenMenus, false, false);
            Write58_ImageMenuRoot("ImageMenuRoot", null, o.ImageMenus, false, false);
            Write61_TabletMenuRoot("TabletMenuRoot", null, o.TabletMenus, false, false);
            Write_DoubleClickRoot("DoubleClickRoot", null, o.DoubleClickActions, false, false);
            Write_ToolPanelRoot("ToolPanelRoot", null, o.ToolPanels, false, false);
            Write_PanelSetRoot("PanelSetRoot", null, o.PanelSets, false, false);
            Write_QuickPropertiesRoot("QuickPropertiesRoot", null, o.QuickPropertiesObjectTypes, false, false);
            Write_QuickPropertiesRoot("RolloverTooltipRoot", null, o.RolloverTooltipObjectTypes, false, false);
            Write_RibbonRoot("RibbonRoot", o.RibbonRoot);
            Write_QuickAccessToolbarRoot("QuickAccessToolbarRoot", null, o.QuickAccessToolbars, false, false);
            Write_LSPFiles("LSPFiles", null, o.LspFiles, false, false);
            if (o.LspFiles != null)
            {
                foreach (string lsp in o.LspFiles)
                {
                    WriteElementString("LSPFile", null, lsp);
                }
            }
            WriteEndElement();
        }
        
        void Write30_AcceleratorRoot(string n, string ns, AcceleratorCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(AcceleratorCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("AcceleratorRoot", null);
            if (o != null)
            {
                foreach (MenuAccelerator menuAccelerator in o)
                {
                    Write31_MenuAccelerator("MenuAccelerator", null, menuAccelerator, false, false);
                }
            }
            WriteEndElement(o);
        }
        
        void Write31_MenuAccelerator(string n, string ns, MenuAccelerator o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(MenuAccelerator)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("MenuAccelerator", null);
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write32_Accelerator("Accelerator", null, o, false, false);
            WriteEndElement(o);
        }
        
        void Write32_Accelerator(string n, string ns, MenuAccelerator o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(MenuAccelerator)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns);
            if (needType) 
                WriteXsiType("Accelerator", null);
            Write33_AccelKeyCombo("KeyCombo", null, o.KeyCombo, false, false);
            
            //write menuitem
            WriteMacroID(o.MacroID);
            WriteEndElement();
        }
        
        void Write33_AccelKeyCombo(string n, string ns, AcceleratorKeyCombo o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(AcceleratorKeyCombo)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("AccelKeyCombo", null);
            WriteAttribute("accKeys", "", Write34_AccelKeys(o.ModifierKey));
            WriteAttribute("AccelChar", "", o.AcceleratorCharacter);
            WriteAttribute("VirtualChar", "", o.VirtualCharacter);
            WriteAttribute("bUseVirtual", "", System.Xml.XmlConvert.ToString(o.bUseVirtual));
            WriteEndElement(o);
        }
        
        string Write34_AccelKeys(AcceleratorKey v) 
        {
            string s = null;
            switch (v) 
            {
                case AcceleratorKey.NONE: s = @"NONE"; break;
                case AcceleratorKey.SHIFT: s = @"SHIFT"; break;
                case AcceleratorKey.CTRL: s = @"CTRL"; break;
                case AcceleratorKey.ALT: s = @"ALT"; break;
                case AcceleratorKey.SHIFTCTRL: s = @"SHIFT+CTRL"; break;
                case AcceleratorKey.SHIFTALT: s = @"SHIFT+ALT"; break;
                case AcceleratorKey.CTRLALT: s = @"CTRL+ALT"; break;
                case AcceleratorKey.SHIFTCTRLALT: s = @"SHIFT+CTRL+ALT"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        void WriteMacroID(string macroID)
        {
            if (!Util.IsEmpty(macroID))
            {
                WriteStartElement("MenuItem");

                WriteStartElement("MacroRef");
                WriteAttribute("MenuMacroID", "", macroID);
                WriteEndElement();

                WriteEndElement();
            }
        }
        
        void Write37_OverrideRoot(string n, string ns, TemporaryOverrideCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(TemporaryOverrideCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("OverrideRoot", null);
            if (o != null)
            {
                foreach (TemporaryOverride temporaryOverride in o)
                {
                    Write38_Override("Override", null, temporaryOverride, false, false);
                }
            }
            WriteEndElement(o);
        }
        
        void Write38_Override(string n, string ns, TemporaryOverride o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(TemporaryOverride)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("Override", null);
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write39_OverrideKey("Key", null, o.Key, false, false);
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            Write11_XlateString("Description", null, o.SerializedDescription, false, false);
            Write40_OverrideItem("OverrideItem", null, o.DownOverride, false, false);
            Write40_OverrideItem("OverrideItem", null, o.UpOverride, false, false);
            WriteEndElement(o);
        }
        
        void Write39_OverrideKey(string n, string ns, OverrideKey o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(OverrideKey)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("OverrideKey", null);
            WriteAttribute("Code", "", o.Code);
            WriteEndElement(o);
        }
        
        void Write40_OverrideItem(string n, string ns, OverrideItem o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(OverrideItem)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("OverrideItem", null);
            WriteAttribute("KeyState", "", o.SerializedKeyState);
            WriteMacroID(o.MacroID);
            WriteEndElement(o);
        }
        
        void Write41_ButtonRoot(string n, string ns, ButtonGroupCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (!(t.IsSubclassOf(typeof(ButtonGroupCollection)))) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ButtonRoot", null);
            if (o != null)
            {
                foreach (ButtonGroup buttonGroup in o)
                {
                    Write42_ButtonGroup("ButtonGroup", null, buttonGroup, false, false);
                }
            }
            WriteEndElement(o);
        }
        
        void Write42_ButtonGroup(string n, string ns, ButtonGroup o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ButtonGroup)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ButtonGroup", null);
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            if (o.Aliases != null)
            {
                foreach (string alias in o.Aliases)
                {
                    WriteElementString("Alias", null, alias);
                }
            }
            if (o.ButtonItems != null)
            {
                foreach (ButtonItem buttonItem in o.ButtonItems)
                {
                    Write43_ButtonItem("ButtonItem", null, buttonItem, false, false);
                }
            }
            WriteEndElement(o);
        }
        
        void Write43_ButtonItem(string n, string ns, ButtonItem o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ButtonItem)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ButtonItem", null);
            WriteAttribute("BlankLine", "", System.Xml.XmlConvert.ToString(o.BlankLine));
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteMacroID(o.MacroID);
            WriteEndElement(o);
        }
        
        void Write44_PopMenuRoot(string n, string ns, PopMenuCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(PopMenuCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("PopMenuRoot", null);
            foreach (PopMenu popMenu in o)
            {
                Write45_PopMenu("PopMenu", null, popMenu, false, false);
            }
            WriteEndElement(o);
        }
        
        void Write45_PopMenu(string n, string ns, PopMenu o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(PopMenu)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("PopMenu", null);
            WriteAttribute("hasDiesel", "", System.Xml.XmlConvert.ToString(o.HasDiesel));
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);

            AliasCollection a2 = o.Aliases;
            if (a2 != null)
            {
                for (int i = 0; i < a2.Count; i++)
                {
                    WriteElementString("Alias", null, a2[i]);
                }
            }
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            Write11_XlateString("Description", null, o.SerializedDescription, false, false);
            PopMenuItemCollection a1 = o.PopMenuItems;
            if (a1 != null)
            {
                for (int i = 0; i < a1.Count; i++)
                {
                    object ele = a1[i];
                    if (ele is PopMenuItem)
                    {
                        Write46_PopMenuItem("PopMenuItem", null, (PopMenuItem)ele, false, false);
                    }
                    else if (ele is PopMenuRef)
                    {
                        Write47_PopMenuRef("PopMenuRef", null, (PopMenuRef)ele, false, false);
                    }
                    else if (ele != null)
                    {
                        throw CreateUnknownTypeException(ele);
                    }
                }
            }
            WriteEndElement(o);
        }
        
        void Write46_PopMenuItem(string n, string ns, PopMenuItem o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(PopMenuItem)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("PopMenuItem", null);
            WriteAttribute("IsSeparator", "", System.Xml.XmlConvert.ToString(o.IsSeparator));
            WriteAttribute("hasDiesel", "", System.Xml.XmlConvert.ToString(o.HasDiesel));
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("Loader", "", o.Loader);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteMM_XlateStringRef("NameRef", null, o.SerializedNameRef, false, false);
            WriteMacroID(o.MacroID);
            WriteEndElement(o);
        }
        
        void WriteMM_XlateStringRef(string n, string ns, XlateStringRef o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(XlateStringRef)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("XlateStringRef", null);
            WriteAttribute("UID", "", o.UID);
            WriteAttribute("xlate", "", System.Xml.XmlConvert.ToString(o.xlate));
            WriteValue(o.Text);
            WriteEndElement(o);
        }
        
        void Write47_PopMenuRef(string n, string ns, PopMenuRef o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(PopMenuRef)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("PopMenuRef", null);
            WriteAttribute("pUID", "", o.MenuReference);
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }
        
        void Write_ToolPanelRoot(string n, string ns, ToolPanelCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ToolPanelCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ToolPanelRoot", null);
            foreach (ToolPanel toolPanel in o)
            {
                Write_ToolPanel("ToolPanel", null, toolPanel, false, false);
            }
            WriteEndElement(o);
        }

        void Write_LSPFiles(string n, string ns, LspFileCollection o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t != typeof(LspFileCollection))
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType("LSPFiles", null);
            for (int i = 0; i < o.Count; i++)
            {
                string s = o.GetFileNameByIndex(i);
                Write_LSPFile("LSPFile", null, s, false, false);
            }
            WriteEndElement(o);
        }

        void Write_LSPFile(string n, string ns, string fileName, bool isNullable, bool needType)
        {
            WriteStartElement(n, ns);
            if (needType)
                WriteXsiType("LSPFile", null);
            WriteValue(fileName);
            WriteEndElement();
        } 

        void Write_PanelSetRoot(string n, string ns, PanelSetCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(PanelSetCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("PanelSetRoot", null);
            foreach (PanelSet panelSet in o)
            {
                Write_PanelSet("PanelSet", null, panelSet, false, false);
            }
            WriteEndElement(o);
        }
        
        void Write_PanelSet(string n, string ns, PanelSet o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(PanelSet)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("PanelSet", null);
            WriteAttribute("UID", "", o.ElementID);
            foreach (Panel panel in o.Panels)
            {
                Write_Panel("Panel", null, panel, false, false);
            }
            WriteEndElement(o);
        }
        
        void Write_Panel(string n, string ns, Panel o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(Panel)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("Panel", null);
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            Write11_XlateString("Description", null, o.SerializedDescription, false, false);

            if (o.Aliases != null)
            {
                for (int i = 0 ; i < o.Aliases.Count; i++ )
                {
                    WriteElementString("Alias", null, o.Aliases[i]);
                }
            }
            WriteImage("SmallImage", null, o.SmallImage, false, false);
            WriteImage("LargeImage", null, o.LargeImage, false, false);
            Write_PanelRef("PanelItemRef", null, o.UpperPanel, false, false);
            Write_PanelRef("PanelItemRef", null, o.LowerPanel, false, false);
            WriteEndElement(o);
        }
        
        void Write_PanelRef(string n, string ns, ToolPanelRef o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ToolPanelRef)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("PanelItemRef", null);
            WriteAttribute("UID", "", o.PanelReference);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }
        
        void Write_ToolPanel(string n, string ns, ToolPanel o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ToolPanel)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ToolPanel", null);
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            if (o.Aliases != null)
            {
                for (int i = 0; i < o.Aliases.Count; i++)
                {
                    WriteElementString("Alias", null, o.Aliases[i]);
                }
            }
            Write11_XlateString("Description", null, o.SerializedDescription, false, false);
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            ToolbarItemCollection a = o.ToolbarItems;
            if (a != null)
            {
                for (int i = 0; i < a.Count; i++)
                {
                    object ele = a[i];
                    if (ele is ToolbarFlyout)
                    {
                        Write52_ToolbarFlyout("ToolbarFlyout", null, (ToolbarFlyout)ele, false, false);
                    }
                    else if (ele is ToolbarButton)
                    {
                        Write53_ToolbarButton("ToolbarButton", null, (ToolbarButton)ele, false, false);
                    }
                    else if (ele is ToolbarControl)
                    {
                        Write50_ToolbarControl("ToolbarControl", null, (ToolbarControl)ele, false, false);
                    }
                    else if (ele != null)
                    {
                        throw CreateUnknownTypeException(ele);
                    }
                }
            }
            WriteEndElement(o);
        }
        
        void Write48_ToolbarRoot(string n, string ns, ToolbarCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ToolbarCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ToolbarRoot", null);
            foreach (Toolbar toolbar in o)
            {
                Write49_Toolbar("Toolbar", null, toolbar, false, false);
            }
            WriteEndElement(o);
        }
        
        void Write49_Toolbar(string n, string ns, Toolbar o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(Toolbar)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("Toolbar", null);
            WriteAttribute("ToolbarOrient", "", Write17_ToolbarOrient(o.ToolbarOrient));
            WriteAttribute("ToolbarVisible", "", Write54_ToolbarVisible(o.ToolbarVisible));
            WriteAttribute("xval", "", System.Xml.XmlConvert.ToString(o.XCoordinate));
            WriteAttribute("yval", "", System.Xml.XmlConvert.ToString(o.YCoordinate));
            WriteAttribute("rows", "", System.Xml.XmlConvert.ToString(o.Rows));
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);

            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            if (o.Aliases != null)
            {
                for (int i = 0; i < o.Aliases.Count; i++)
                {
                    WriteElementString("Alias", null, o.Aliases[i]);
                }
            }
            Write11_XlateString("Description", null, o.SerializedDescription, false, false);

            Write11_XlateString("Name", null, o.SerializedName, false, false);
            ToolbarItemCollection a = o.ToolbarItems;
            if (a != null)
            {
                for (int i = 0; i < a.Count; i++)
                {
                    object ele = a[i];
                    if (ele is ToolbarFlyout)
                    {
                        Write52_ToolbarFlyout("ToolbarFlyout", null, (ToolbarFlyout)ele, false, false);
                    }
                    else if (ele is ToolbarButton)
                    {
                        Write53_ToolbarButton("ToolbarButton", null, (ToolbarButton)ele, false, false);
                    }
                    else if (ele is ToolbarControl)
                    {
                        Write50_ToolbarControl("ToolbarControl", null, (ToolbarControl)ele, false, false);
                    }
                    else if (ele != null)
                    {
                        throw CreateUnknownTypeException(ele);
                    }
                }
            }
            WriteEndElement(o);
        }
        
        void Write50_ToolbarControl(string n, string ns, ToolbarControl o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ToolbarControl)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ToolbarControl", null);
            WriteAttribute("Control", "", Write51_ControlType(o.ControlType, o.CustomControlName));
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("Loader", "", o.Loader);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }
        
        string Write51_ControlType(ControlType v, string customControlName) 
        {
            string s = null;
            switch (v) 
            {
                case ControlType.LayerControl: s = @"LayerControl"; break;
                case ControlType.LineTypeControl: s = @"LineTypeControl"; break;
                case ControlType.OPTColorControl: s = @"OPTColorControl"; break;
                case ControlType.LineWeightControl: s = @"LineWeightControl"; break;
                case ControlType.RefblknameControl: s = @"RefblknameControl"; break;
                case ControlType.ViewportScaleControl: s = @"ViewportScaleControl"; break;
                case ControlType.ViewControl: s = @"ViewControl"; break;
                case ControlType.PlotStyleControl: s = @"PlotStyleControl"; break;
                case ControlType.UCSControl: s = @"UCSControl"; break;
                case ControlType.DimStyleControl: s = @"DimStyleControl"; break;
                case ControlType.UndoSkinnyButtonControl: s = @"UndoSkinnyButtonControl"; break;
                case ControlType.RedoSkinnyButtonControl: s = @"RedoSkinnyButtonControl"; break;
                case ControlType.TxtStyleControl: s = @"TxtStyleControl"; break;
                case ControlType.TblStyleControl: s = @"TblStyleControl"; break;
                case ControlType.NamedViewControl: s = @"NamedViewControl"; break;
                case ControlType.WorkspacesControl: s = @"WorkspacesControl"; break;
                case ControlType.MldStyleControl: s = @"MldStyleControl"; break;
                case ControlType.FindTextControl: s = @"FindTextControl"; break;
                case ControlType.ContentSearchControl: s = @"ContentSearchControl"; break;
                case ControlType._3DNavViewComboCtrl: s = @"3DNavViewComboCtrl"; break;
                case ControlType._3DNavZoomSliderControl: s = @"3DNavZoomSliderControl"; break;
                case ControlType._3DNavStepSizeSliderControl: s = @"3DNavStepSizeSliderControl"; break;
                case ControlType._3DNavStepsPerSecSliderControl: s = @"3DNavStepsPerSecSliderControl"; break;
                case ControlType._3DNavPointTriplet1: s = @"3DNavPointTriplet1"; break;
                case ControlType._3DNavPointTriplet2: s = @"3DNavPointTriplet2"; break;
                case ControlType.LightSliderControl1: s = @"LightSliderControl1"; break;
                case ControlType.LightSliderControl2: s = @"LightSliderControl2"; break;
                case ControlType.LightSliderControl3: s = @"LightSliderControl3"; break;
                case ControlType.LightSliderControl4: s = @"LightSliderControl4"; break;
                case ControlType.LightSliderControl5: s = @"LightSliderControl5"; break;
                case ControlType.LightColorCorrectCtrl: s = @"LightColorCorrectCtrl"; break;
                case ControlType.RenderStyleControl: s = @"RenderStyleControl"; break;
                case ControlType.RenderProgressControl: s = @"RenderProgressControl"; break;
                case ControlType.RenderImageQualityControl: s = @"RenderImageQualityControl"; break;
                case ControlType.RenderOutputFileControl: s = @"RenderOutputFileControl"; break;
                case ControlType.RenderOutputSizeControl: s = @"RenderOutputSizeControl"; break;
                case ControlType.VSStylesComboControl: s = @"VSStylesComboControl"; break;
                case ControlType.VSEdgeColorControl: s = @"VSEdgeColorControl"; break;
                case ControlType.VSEdgeOverhangSliderControl: s = @"VSEdgeOverhangSliderControl"; break;
                case ControlType.VSJitterEdgeSliderControl: s = @"VSJitterEdgeSliderControl"; break;
                case ControlType.VSSilhouetteEdgeWidthSliderControl: s = @"VSSilhouetteEdgeWidthSliderControl"; break;
                case ControlType.VSObscuredEdgeColorControl: s = @"VSObscuredEdgeColorControl"; break;
                case ControlType.VSIntersectionEdgeColorControl: s = @"VSIntersectionEdgeColorControl"; break;
                case ControlType.LayerStateComboControl: s = @"LayerStateComboControl"; break;
                case ControlType.LayerLockTransparencySliderControl: s = @"LayerLockTransparencySliderControl"; break;
                case ControlType.LayerFilterComboControl: s = @"LayerFilterComboControl"; break;
                case ControlType.TextHeightComboControl: s = @"TextHeightComboControl"; break;
                case ControlType.CustomControl: s = customControlName; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }
        
        void Write52_ToolbarFlyout(string n, string ns, ToolbarFlyout o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ToolbarFlyout)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ToolbarFlyout", null);
            WriteAttribute("UseOwnIcon", "", System.Xml.XmlConvert.ToString(o.UseOwnIcon));
            WriteAttribute("pTargetAlias", "", o.ToolbarReference);
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("Loader", "", o.Loader);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("FlyoutName", null, o.SerializedFlyoutName, false, false);
            Write11_XlateString("Description", null, o.SerializedDescription, false, false);

            WriteImage("SmallImage", null, o.SmallImage, false, false);
            WriteImage("LargeImage", null, o.LargeImage, false, false);
            WriteEndElement(o);
        }
        
        void Write53_ToolbarButton(string n, string ns, ToolbarButton o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ToolbarButton)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ToolbarButton", null);
            //When IsRowBreak is not false, don't write IsSeparator nor DrawSeparator
            if (o.IsRowBreak)
            {
                WriteAttribute("IsRowBreak", "", System.Xml.XmlConvert.ToString(o.IsRowBreak));
            }
            else
            {
                WriteAttribute("IsSeparator", "", System.Xml.XmlConvert.ToString(o.IsSeparator));
                if (o.IsSeparator && !o.DrawSeparator)
                    WriteAttribute("DrawSeparator", "", System.Xml.XmlConvert.ToString(o.DrawSeparator));
            }
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("Loader", "", o.Loader);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            WriteMacroID(o.MacroID);
            WriteEndElement(o);
        }
        
        string Write54_ToolbarVisible(ToolbarVisible v) 
        {
            string s = null;
            switch (v) 
            {
                case ToolbarVisible.hide: s = @"hide"; break;
                case ToolbarVisible.show: s = @"show"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }
        
        void Write55_ScreenMenuRoot(string n, string ns, ScreenMenuCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ScreenMenuCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ScreenMenuRoot", null);
            foreach (ScreenMenu screenMenu in o)
            {
                Write56_ScreenMenu("ScreenMenu", null, screenMenu, false, false);
            }
            WriteEndElement(o);
        }
        
        void Write56_ScreenMenu(string n, string ns, ScreenMenu o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ScreenMenu)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ScreenMenu", null);
            WriteAttribute("StartLine", "", System.Xml.XmlConvert.ToString(o.StartLine));
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            AliasCollection a1 = o.Aliases;
            if (a1 != null)
            {
                for (int i = 0; i < a1.Count; i++)
                {
                    WriteElementString("Alias", null, a1[i]);
                }
            }
            Write11_XlateString("Name", null, o.SerializedName, false, false);

            Write11_XlateString("Description", null, o.SerializedDescription, false, false);
            ScreenMenuItemCollection a = o.ScreenMenuItems;
            if (a != null)
            {
                for (int i = 0; i < a.Count; i++)
                {
                    Write57_ScreenMenuItem("ScreenMenuItem", null, ((ScreenMenuItem)a[i]), false, false);
                }
            }
            WriteEndElement(o);
        }
        
        void Write57_ScreenMenuItem(string n, string ns, ScreenMenuItem o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ScreenMenuItem)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ScreenMenuItem", null);
            WriteAttribute("BlankLine", "", System.Xml.XmlConvert.ToString(o.BlankLine));
            WriteAttribute("UID","", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("DisplayName", null, o.SerializedName, false, false);

            WriteMacroID(o.MacroID);
            WriteEndElement(o);
        }
        
        void Write58_ImageMenuRoot(string n, string ns, ImageMenuCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ImageMenuCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ImageMenuRoot", null);
            if (o != null)
            {
                foreach (ImageMenu imageMenu in o)
                {
                    Write59_ImageMenu("ImageMenu", null, imageMenu, false, false);
                }
            }
            WriteEndElement(o);
        }
        
        void Write59_ImageMenu(string n, string ns, ImageMenu o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ImageMenu)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ImageMenu", null);
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            AliasCollection a1 = o.Aliases;
            if (a1 != null)
            {
                for (int i = 0; i < a1.Count; i++)
                {
                    WriteElementString("Alias", null, a1[i]);
                }
            }
            Write11_XlateString("DialogTitle", null, o.SerializedDialogTitle, false, false);

            Write11_XlateString("Description", null, o.SerializedDescription, false, false);
            ImageMenuItemCollection a = o.ImageMenuItems;
            if (a != null)
            {
                for (int i = 0; i < a.Count; i++)
                {
                    Write60_ImageMenuItem("ImageMenuItem", null, ((ImageMenuItem)a[i]), false, false);
                }
            }
            WriteEndElement(o);
        }
        
        void Write60_ImageMenuItem(string n, string ns, ImageMenuItem o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ImageMenuItem)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("ImageMenuItem", null);
            WriteAttribute("BlankLine", "", System.Xml.XmlConvert.ToString(o.BlankLine));
            WriteAttribute("SlideLibrary", "", o.SlideLibrary);
            WriteAttribute("SlideName", "", o.SlideName);
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("DisplayName", null, o.SerializedName, false, false);

            WriteMacroID(o.MacroID);
            WriteEndElement(o);
        }
        
        void Write61_TabletMenuRoot(string n, string ns, TabletMenuCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(TabletMenuCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("TabletMenuRoot", null);
            if (o != null)
            {
                foreach (TabletMenu tabletMenu in o)
                {
                    Write62_TabletMenu("TabletMenu", null, tabletMenu, false, false);
                }
            }
            WriteEndElement(o);
        }
        
        void Write62_TabletMenu(string n, string ns, TabletMenu o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(TabletMenu)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("TabletMenu", null);
            WriteAttribute("TabletArea", "", System.Xml.XmlConvert.ToString(o.TabletArea));
            WriteAttribute("Rows", "", System.Xml.XmlConvert.ToString(o.Rows));
            WriteAttribute("Columns", "", System.Xml.XmlConvert.ToString(o.Columns));
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            if (o.Aliases != null)
            {
                foreach (string alias in o.Aliases)
                {
                    WriteElementString("Alias", null, alias);
                }
            }
            TabletMenuItemCollection tabletMenuItems = o.TabletMenuItems;
            {
                int i, itemCount;
                if (o.TabletMenuItems != null)
                {
                    // if the tablet menu items are at least the size of the user panels then
                    // only write up to the panel amount of items (items used in panels)
                    if (o.TabletMenuItems.Count >= o.TabletArea)
                        itemCount = o.TabletArea;
                    else
                        // write available items, unused items will created on dxf export
                        itemCount = o.TabletMenuItems.Count;

                    for (i = 0; i < itemCount; i++)
                    {
                        Write63_TabletMenuItem("TabletMenuItem", null, tabletMenuItems[i], false, false);
                    }
                }
                WriteEndElement(o);
            }
        }
        
        void Write63_TabletMenuItem(string n, string ns, TabletMenuItem o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(TabletMenuItem)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("TabletMenuItem", null);
            WriteAttribute("BlankLine", "", System.Xml.XmlConvert.ToString(o.BlankLine));
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);

            WriteMacroID(o.MacroID);
            WriteEndElement(o);
        }
        
        void Write_DoubleClickRoot(string n, string ns, DoubleClickCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(DoubleClickCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("DoubleClickRoot", null);
            if (o != null)
            {
                foreach (DoubleClickAction doubleClickAction in o)
                {
                    Write_DoubleClickAction("DoubleClickAction", null, doubleClickAction, false, false);
                }
            }
            WriteEndElement(o);
        }
        
        void Write_DoubleClickAction(string n, string ns, DoubleClickAction o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(DoubleClickAction)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("DoubleClickAction", null);
            WriteAttribute("DxfName", "", o.DxfName);
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("Name", null, o.SerializedName, false, false);

            Write11_XlateString("Description", null, o.SerializedDescription, false, false);
            if (o.DoubleClickCmd != null)
                WriteMacroID(o.DoubleClickCmd.MacroID);

            WriteEndElement(o);
        }
        
        void Write_QuickPropertiesRoot(string n, string ns, ObjectTypeCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ObjectTypeCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("QuickPropertiesRoot", null);
            foreach (ObjectType objectType in o)
            {
                if ((objectType._propCollection != null && VerifyObjectHasProperties(objectType._propCollection)) ||
                    objectType.SubtypeList.Count > 0)
                {
                    Write_ObjectType("QuickObjectType", null, objectType, false, false);
                }
            }
            WriteEndElement(o);
        }
        
        bool VerifyObjectHasProperties(PropertyCollection prop)
        {
            foreach (ObjectPropertyBase o in prop)
            {
                if (o is ObjectProperty)
                {
                    if (o.state != ObjectPropertyBase.ObjectPropertyState.Marked)
                        continue;
                    //If there is a marked property available, we don't have to go further
                    return true;
                }
                else if (o is ObjectPropertyCategory)
                {
                    ObjectPropertyCategory objectPropertyCategory = o as ObjectPropertyCategory;
                    if ((objectPropertyCategory.PropertyList != null) && //A Category can have an empty property list
                        VerifyObjectHasProperties(objectPropertyCategory.PropertyList))
                        return true;
                }
            }
           return false;
        }
        
        void Write_ObjectType(string n, string ns, ObjectType o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ObjectType) && t != typeof(ObjectSubtype)) 
                    throw CreateUnknownTypeException(o);
            }
            //If every subtypes don't have any property but no category, the parent one should not be saved either.
            bool LookforAncestorProperties=false;
            if (o.SubtypeList.Count > 0)
            {
                foreach (ObjectSubtype objectTypeSubtype in o.SubtypeList)
                {
                    LookforAncestorProperties = true;
                    if (objectTypeSubtype._propCollection != null && VerifyObjectHasProperties(objectTypeSubtype._propCollection))
                    {
                        LookforAncestorProperties = false;
                        break;
                    }
                }
            }
            if (LookforAncestorProperties) return;
            
            ObjectSubtype objectSubtype = o as ObjectSubtype;
            if (objectSubtype != null && !_writingObjectTypeWithSubtypes)
                return;
  
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("QuickObjectType", null);
            
            if (objectSubtype != null) 
                WriteAttribute("SubtypeGUID","" , objectSubtype.GUID);
            else if (o.SubtypeList.Count > 0)
                WriteAttribute("HasSubtypes", "", "Yes");
            if (!o.IsEntityType)
                WriteAttribute("CustomType", "", "Yes");
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("Name", null, o.SerializedDisplayName, false, false);
            
            WriteElementString("QuickClassName", null, o.ClassName);
            if (o.SubtypeList.Count == 0)
            {
                //The category may no be empty but has no property at all, so the type should not be saved.
                if (o._propCollection != null && VerifyObjectHasProperties(o._propCollection))
                    Write_PropertyCollection("QuickProperties", null, o._propCollection, false, false);
            }
            else
            {
                bool subtypesElementStarted = false;
                foreach (ObjectSubtype objectSubtype1 in o.SubtypeList)
                {
                    //Save the Subtypes only if the subtypes has properties
                    if (objectSubtype1._propCollection != null && VerifyObjectHasProperties(objectSubtype1._propCollection))
                    {
                        if (!subtypesElementStarted)
                        {
                            WriteStartElement("Subtypes",null);
                            _writingObjectTypeWithSubtypes = true;
                            subtypesElementStarted = true;
                        }
                        Write_ObjectType("QuickObjectType", null, objectSubtype1, false, false);
                    }
                }
                if (subtypesElementStarted)
                {
                    _writingObjectTypeWithSubtypes = false;
                    WriteEndElement();
                }
            }
            WriteEndElement(o);
        }
        
        void Write_PropertyCollection(string n, string ns, PropertyCollection o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(PropertyCollection)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("QuickProperties", null);
            if (o != null)
            {
                for (int i = 0; i < o.Count; i++)
                {
                    object ele = o[i];
                    if (ele is ObjectProperty)
                    {
                        ObjectProperty oproperty = ele as ObjectProperty;
                        if (oproperty.state == ObjectPropertyBase.ObjectPropertyState.Marked)
                            Write_ObjectProperty("QuickObjectProperty", null, (ObjectProperty)ele, false, false);
                    }
                    else if (ele is ObjectPropertyCategory)
                    {
                        Write_ObjectPropertyCategory("QuickObjectPropertyCategory", null, (ObjectPropertyCategory)ele, false, false);
                    }
                    else if (ele != null)
                    {
                        throw CreateUnknownTypeException(ele);
                    }
                }
            }
            WriteEndElement(o);
        }
        
        void Write_ObjectProperty(string n, string ns, ObjectProperty o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ObjectProperty)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("QuickObjectProperty", null);
            //Don't write Dispid when the GUID should be used. Not having the dispid is a way to say: don't use dispid
            if (o.dispid != -23) 
                WriteAttribute("Dispid", "", System.Xml.XmlConvert.ToString(o.dispid));
            if (o.guid!=null && o.guid.CompareTo("")!=0)
                WriteAttribute("Guid", "", o.guid);
            WriteAttribute("CompareByGuid", "", System.Xml.XmlConvert.ToString(o.compareByGuid));
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            WriteEndElement(o);
        }
        
        void Write_ObjectPropertyCategory(string n, string ns, ObjectPropertyCategory o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType) 
            {
                Type t = o.GetType();
                if (t != typeof(ObjectPropertyCategory)) 
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType) 
                WriteXsiType("QuickObjectPropertyCategory", null);
            WriteAttribute("CategoryId", "", System.Xml.XmlConvert.ToString(o.categoryId));
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            if (o.PropertyList != null && VerifyObjectHasProperties(o.PropertyList))
                Write_PropertyCollection("QuickProperties", null, o.PropertyList, false, false);
            WriteEndElement(o);
        }
        
        protected override void InitCallbacks() 
        {
        }
        
        string Write65_ModelLayoutIgnoreToggle(ModelLayoutIgnoreToggle v) 
        {
            string s = null;
            switch (v) 
            {
                case ModelLayoutIgnoreToggle.Model: s = @"Model"; break;
                case ModelLayoutIgnoreToggle.Layout: s = @"Layout"; break;
                case ModelLayoutIgnoreToggle.ignore: s = @"ignore"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        void Write_QuickAccessToolbarRoot(string n, string ns, QuickAccessToolbarCollection o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t != typeof(QuickAccessToolbarCollection))
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType("QuickAccessToolbarRoot", null);
            foreach (QuickAccessToolbar qat in o)
            {
                Write_QATToolbar("QuickAccessToolbar", null, qat, false, false);
            }
            WriteEndElement(o);
        }

        void Write_QATToolbar(string n, string ns, QuickAccessToolbar o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t != typeof(QuickAccessToolbar))
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType("QuickAccessToolbar", null);
            
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            if (o.Aliases != null)
            {
                for (int i = 0; i < o.Aliases.Count; i++)
                {
                    WriteElementString("Alias", null, o.Aliases[i]);
                }
            }
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            Write11_XlateString("Description", null, o.SerializedDescription, false, false);
            RibbonItemCollection itemCollection = o.RibbonItems;
            if (itemCollection != null)
            {
                for (int i = 0; i < itemCollection.Count; i++)
                {
                    RibbonItem ribbonItem = itemCollection[i];
                    if (ribbonItem != null)
                    {
                        // Writing a RibbonItem
                        Write_RibbonItem(ribbonItem);
                    }
                }
            }
            WriteEndElement(o);
        }

        internal void Write_QuickAccessToolbarItems(string n, string ns, QuickAccessToolbarData data,
            bool isNullable, bool needType)
        {
            if (data == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = data.GetType();
                if (t != typeof (QuickAccessToolbarData)) throw CreateUnknownTypeException(data);
            }
            WriteStartElement(n, ns, data);
            if (needType) WriteXsiType("QuickAccessToolbarItems", null);
            WriteAttribute("ToolbarId", "", data.Id);
            WriteAttribute("Orientation", "", Write_QuickAccessToolbarOrientation(data.Orientation));
            WriteEndElement(data);
        }

        void Write_QuickAccessToolbarItem(string n, string ns, RibbonItem o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            WriteStartElement(n, ns);
            if (needType)
                WriteXsiType("QuickAccessToolbarItem", null);
            WriteAttribute("Id", "", o.Id); // When referencing ribbon items and panels, the Ids must be used
            WriteAttribute("UID", "", o.ElementID);
            WriteEndElement();
        }

        internal void Write_WSQuickAccessToolbarRoot(string n, string ns, WorkspaceQuickAccessToolbar o, bool isNullable,
            bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t != typeof(WorkspaceQuickAccessToolbar))
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType("WSQuickAccessToolbarRoot", null);
            Write_WSQuickAccessToolbarReference("WSQuickAccessToolbarReference", null, o, false, false);
            WriteEndElement(o);
        }

        string Write_QuickAccessToolbarOrientation(QuickAccessToolbarOrientation v)
        {
            string s = null;
            switch (v) 
            {
                case QuickAccessToolbarOrientation.Above: s = @"Above"; break;
                case QuickAccessToolbarOrientation.Below: s = @"Below"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        void Write_WSQuickAccessToolbarReference(string n, string ns, WorkspaceQuickAccessToolbar o, bool isNullable,
            bool needType)
        {
            if (o == null)
            {
                if (isNullable) 
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t != typeof (WorkspaceQuickAccessToolbar))
                    throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns);
            if (needType) 
                WriteXsiType("WSQuickAccessToolbarReference", null);
            // When instantiating a new object, the MenuGroup is not written... Use the string MenuGroupName field to extract
            // it from the parent
            if (!String.IsNullOrEmpty(o.MenuGroup))
            {
                WriteAttribute("MenuGroup", "", o.MenuGroup);
            }
            else if (o.Parent!=null && o.CustomizationSection!=null)
            {
                WriteAttribute("MenuGroup", "", o.CustomizationSection.MenuGroupName);
            }
            WriteAttribute("ToolbarId", "", o.ToolbarId);
            WriteAttribute("Orientation", "", Write_QuickAccessToolbarOrientation(o.Orientation));
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement();
        }
        
        internal CuiSerializationWriter() {
        }

        void NullStatement()
        {
        }

        string Write_RibbonAutoHideMode(RibbonAutoHideMode v)
        {
            string s = null;
            switch (v)
            {
                case RibbonAutoHideMode.None: s=@"None";break;
                case RibbonAutoHideMode.HidePanelBar: s = @"HidePanelBar"; break;
                case RibbonAutoHideMode.HidePanel: s = @"HidePanel"; break;
                case RibbonAutoHideMode.TruncatePanelBar: s = @"TruncatePanelBar"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        string Write_RibbonLockModes(RibbonLockModes v)
        {
            string s = null;
            switch (v)
            {
                case RibbonLockModes.None: s = @"None"; break;
                case RibbonLockModes.LockDockedPanels: s = @"LockDockedPanels"; break;
                case RibbonLockModes.LockFloatingPanels: s = @"LockFloatingPanels"; break;
                case RibbonLockModes.LockTabs: s = @"LockTabs"; break;
                case RibbonLockModes.LockAll: s = @"LockAll"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        internal void Write_WSRibbonRoot(string n, string ns, WSRibbonRoot o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(WSRibbonRoot)) { NullStatement(); }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType("WSRibbonRoot", null);
            WriteAttribute("AutoHideMode", "", Write_RibbonAutoHideMode(o.AutoHideMode));
            WriteAttribute("LockMode", "", o.LockMode.ToString());
            WriteAttribute("ShowPanelTitleInHorizontalOrientation", "", System.Xml.XmlConvert.ToString(o.ShowPanelTitleInHorizontalOrientation));
            WriteAttribute("ShowPanelTitleInVerticalOrientation", "", System.Xml.XmlConvert.ToString(o.ShowPanelTitleInVerticalOrientation));
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            foreach (WSRibbonTabSourceReference tabSource in o.WorkspaceTabs)
            {
                Write_WSRibbonTabSourceReference("WSRibbonTabSourceReference", null, tabSource, false, false);
            }
            WriteEndElement(o);
        }

        internal void Write_WSRibbonTabSourceReference(string n, string ns, WSRibbonTabSourceReference o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(WSRibbonTabSourceReference))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType("WSRibbonTabSourceReference", null);
            WriteAttribute("MenuGroup", "", o.MenuGroup);
            WriteAttribute("TabId", "", o.TabId);
            WriteAttribute("Show", "", System.Xml.XmlConvert.ToString(o.Show));
            WriteAttribute("IsActive", "", System.Xml.XmlConvert.ToString(o.IsActive));
            if (String.IsNullOrEmpty(o.ElementID) && o.Parent != null)
            {
                CustomizationSection cs = o.CustomizationSection;
                if (cs != null)
                {
                    String prefix = "ID_WSR";
                    o.ElementID = cs.UIDTable.IssueUID(prefix, prefix, o);
                }
            }
            WriteAttribute("UID", "", o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            if (o.SerializedToolPaletteGroupName!=null && String.IsNullOrEmpty(o.SerializedToolPaletteGroupName.UID) && o.Parent != null)
            {
                CustomizationSection cs = o.CustomizationSection;
                if (cs != null)
                {
                    String prefix = "ID_WSR";
                    o.SerializedToolPaletteGroupName.UID = cs.UIDTable.IssueUID(prefix, prefix, o);
                }
            }
            Write11_XlateString("ToolPaletteGroup", null, o.SerializedToolPaletteGroupName, false, false);
            foreach (WSRibbonPanelSourceReference panelReference in o.Panels)
            {
                Write_WSRibbonPanelSourceReference("WSRibbonPanelSourceReference", null, panelReference, false, false);
            }
            WriteEndElement(o);
        }

        string Write_RibbonPanelResizeStyle(RibbonPanelResizeStyle v)
        {
            string s = null;
            switch (v)
            {
                case RibbonPanelResizeStyle.Default: s = @"Default";break;
                case RibbonPanelResizeStyle.CollapseLast: s = @"CollapseLast"; break;
                case RibbonPanelResizeStyle.NoCollapse: s = @"NoCollapse"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        string Write_RibbonPanelOrient(RibbonPanelOrient v)
        {
            string s = null;
            switch (v)
            {
                case RibbonPanelOrient.Docked: s = @"Docked";break;
                case RibbonPanelOrient.Floating: s = @"Floating"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        string Write_RibbonPanelFloatingOrientation(Orientation v)
        {
            string s = null;
            switch (v)
            {
                case Orientation.Horizontal: s = @"Horizontal";break;
                case Orientation.Vertical: s = @"Vertical"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        void Write_WSRibbonPanelSourceReference(string n, string ns, WSRibbonPanelSourceReference o, bool isNullable, bool needType) 
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(WSRibbonPanelSourceReference))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType("WSRibbonPanelSourceReference", null);
            WriteAttribute("PanelId","",o.PanelId);
            WriteAttribute("Orientation", "", Write_RibbonPanelOrient(o.Orientation)); // Note must use enum not object here
            WriteAttribute("Show","",System.Xml.XmlConvert.ToString(o.Show));
            WriteAttribute("xval", "", System.Xml.XmlConvert.ToString(o.XCoordinate));
            WriteAttribute("yval", "", System.Xml.XmlConvert.ToString(o.YCoordinate));
            WriteAttribute("FloatingGroup", "", System.Xml.XmlConvert.ToString(o.FloatingGroup));
            WriteAttribute("FloatingOrder", "", System.Xml.XmlConvert.ToString(o.FloatingOrder));
            WriteAttribute("FloatingOrientation", "", Write_RibbonPanelFloatingOrientation(o.FloatingOrientation));
            WriteAttribute("PanelResizeOrder", "", System.Xml.XmlConvert.ToString(o.PanelResizeOrder));
            if (String.IsNullOrEmpty(o.ElementID) && o.Parent != null)
            {
                CustomizationSection cs = o.CustomizationSection;
                if (cs != null)
                {
                    String prefix = "ID_WSR";
                    o.ElementID = cs.UIDTable.IssueUID(prefix, prefix, o);
                }
            }
            WriteAttribute("UID", "" ,o.ElementID);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }

        private void Write_RibbonRoot(string n, RibbonRoot o)
        {
            Writer.WriteStartElement(n);
            if (o.RibbonPanelSources.Count > 0)
            {
                Write_RibbonPanelSourceCollection("RibbonPanelSourceCollection", null, o.RibbonPanelSources,false,false);
            }
            if (o.RibbonTabSources.Count > 0)
            {
                Write_RibbonTabSourceCollection("RibbonTabSourceCollection", null, o.RibbonTabSources, false, false);
            }
            if (o.RibbonTabSelectors.Count > 0)
            {
                Write_RibbonTabSelectors("RibbonTabSelectors", null, o.RibbonTabSelectors, false, false);
            }
            Writer.WriteEndElement();
        }

        private void Write_RibbonPanelSourceCollection(string n, string ns, RibbonPanelSourceCollection o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonPanelSourceCollection))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            foreach (RibbonPanelSource panel in o)
            {
                Write_RibbonPanelSource("RibbonPanelSource", null, panel, false, false);                 
            }
            WriteEndElement(o);
        }

        private void Write_RibbonTabSourceCollection(string n, string ns, RibbonTabSourceCollection o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonTabSourceCollection))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);

            foreach (RibbonTabSource tab in o)
            {
                Write_RibbonTabSource("RibbonTabSource", null, tab, false, false);
            }
            WriteEndElement(o);
        }

        private void Write_RibbonTabSelectors(string n, string ns, RibbonTabSelectorCollection o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonTabSelectorCollection))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);

            foreach (RibbonTabSelector selector in o)
            {
                // Write selectors only if they contain valid tab keys.
                if(selector.Tabs.Length > 0)
                  Write_RibbonTabSelector("RibbonTabSelector", null, selector, false, false);
            }
            WriteEndElement(o);
        }

        private void Write_RibbonItem(RibbonItem item)
        {
            if (item is RibbonPanelSource)
            {
                Write_RibbonPanelSource("RibbonPanelSource", null, item as RibbonPanelSource, false, false);
            }
            else if (item is RibbonButton)
            {
                Write_RibbonButton("RibbonButton", null, item as RibbonButton, false,false);
            }
            else if(item is RibbonToggleButton)
            {
                Write_RibbonToggleButton("RibbonToggleButton", null, item as RibbonToggleButton, false, false);
            }
            else if(item is RibbonCommandButton)
            {
                Write_RibbonCommandButton("RibbonCommandButton", null, item as RibbonCommandButton, false, false);
            }
            else if(item is RibbonSeparator)
            {
                Write_RibbonSeparator("RibbonSeparator", null, item as RibbonSeparator, false, false);
            }
            else if(item is RibbonGalleryControl)
            {
                Write_RibbonGalleryControl("RibbonGalleryControl", null, item as RibbonGalleryControl, false, false);
            }
            else if (item is RibbonControl)
            {
                Write_RibbonControl("RibbonControl", null, item as RibbonControl, false, false);
            }
            else if (item is RibbonRow)
            {
                Write_RibbonRow("RibbonRow", null, item as RibbonRow, false, false);
            }
            else if (item is RibbonFoldPanel)
            {
                Write_RibbonFoldPanel("RibbonFoldPanel", null, item as RibbonFoldPanel, false, false);
            }
            else if(item is RibbonRowPanel)
            {
                Write_RibbonRowPanel("RibbonRowPanel", null, item as RibbonRowPanel, false, false);
            }
            else if (item is RibbonDataBoundDropDown)
            {
                Write_RibbonDataBoundDropDown("RibbonDataBoundDropDown", null, item as RibbonDataBoundDropDown, false, false);
            }
            else if (item is RibbonSplitButton)
            {
                Write_RibbonSplitButton("RibbonSplitButton", null, item as RibbonSplitButton, false, false);
            }
            else if (item is RibbonPanelBreak)
            {
                Write_RibbonPanelBreak("RibbonPanelBreak", null, item as RibbonPanelBreak, false, false);
            }
            else if (item is QuickAccessToolbarStandardItem)
            {
                Write_QuickAccessToolbarStandardItem("QuickAccessToolbarStandardItem", null, item as QuickAccessToolbarStandardItem, false, false);
            }
            else if (item is RibbonControlBase)
            {
                Write_RibbonControlBase("RibbonControlBase", null, item as RibbonControlBase, false, false);
            }
        }

        private void Write_RibbonPanelSource(string n, string ns, RibbonPanelSource o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonPanelSource))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("Text", "", o.Text);
            WriteAttribute("HiddenInEditor", "", System.Xml.XmlConvert.ToString(o.IsHiddenInEditor));
            WriteAttribute("KeyTip", "", o.KeyTip);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            // if dialog box launcher available write it out
            if (!String.IsNullOrEmpty(o.DialogBoxLauncher.CommandID))
                Write_RibbonDialogBoxLauncher("DialogBoxLauncher", "", o.DialogBoxLauncher, false, false);
            if (o.Aliases != null)
            {
                foreach (String alias in o.Aliases)
                {
                    WriteElementString("Alias", null, alias);
                }
            }
            foreach (RibbonItem item in o.Items)
            {
                Write_RibbonItem(item);
            }
            WriteEndElement(o);
        }
        private void Write_RibbonDialogBoxLauncher(string n, string ns, RibbonDialogBoxLauncher o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonDialogBoxLauncher))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID", "", o.ElementID);
            if (!String.IsNullOrEmpty(o.CommandID))
            {
                WriteAttribute("CommandID", "", o.CommandID);
                WriteAttribute("CommandType", "", Write_CommandType(o.CommandType));
            }
            WriteAttribute("KeyTip", "", o.KeyTip);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }
        private string Write_CommandType(RibbonCommandHolder.HolderCommandType v)
        {
            string s = null;
            switch (v)
            {
                case RibbonCommandHolder.HolderCommandType.Undetermined: s = @"Undetermined"; break;
                case RibbonCommandHolder.HolderCommandType.Macro: s = @"Macro"; break;
                case RibbonCommandHolder.HolderCommandType.RibbonCommand: s = @"RibbonCommand"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }
        private void Write_RibbonTabSource(string n, string ns, RibbonTabSource o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonTabSource))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);

            WriteAttribute("Text","", o.Text);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID","", o.ElementID);
            WriteAttribute("KeyTip", "", o.KeyTip);
            // Write default display only in non-default state (defaults to AddToWorkspace)
            if (o.DefaultDisplay != DefaultDisplay.AddToWorkspace)
                WriteAttribute("DefaultDisplay", "", Write_DefaultDisplay(o.DefaultDisplay));
            // Write workspace behavior only if in non default state
            if (o.WorkspaceBehavior != TabWorkspaceBehavior.MergeOrAddTab)
                WriteAttribute("WorkspaceBehavior", "", Write_WorkspaceBehavior(o.WorkspaceBehavior));
            if (o.DisplayType != default(ContextualTabDisplayType))
                WriteAttribute("DisplayType", "", Write_RibbonContextualTabDisplayType(o.DisplayType));
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("Name", null, o.SerializedName, false, false);
            if (o.Aliases != null)
            {
                foreach (String alias in o.Aliases)
                {
                    WriteElementString("Alias", null, alias);
                }
            }
            foreach (RibbonPanelSourceReference panelSource in o.Items)
            {
                Write_RibbonPanelSourceReference("RibbonPanelSourceReference", null, panelSource, false, false);
            }
            WriteEndElement(o);
        }

        private string Write_DefaultDisplay(DefaultDisplay v)
        {
            string s = null;
            switch (v)
            {
                case DefaultDisplay.DoNotAddToWorkspace: s = @"DoNotAddToWorkspace";break;
                case DefaultDisplay.AddToWorkspace: s = @"AddToWorkspace"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        private string Write_WorkspaceBehavior(TabWorkspaceBehavior v)
        {
            string s = null;
            switch (v)
            {
                case TabWorkspaceBehavior.AddTabOnly:s = @"AddTabOnly";break;
                case TabWorkspaceBehavior.MergeTabOnly: s = @"MergeTabOnly"; break;
                case TabWorkspaceBehavior.MergeOrAddTab: s = @"MergeOrAddTab"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        private string Write_RibbonContextualTabDisplayType(ContextualTabDisplayType v)
        {
            string s = null;
            switch (v)
            {
                case ContextualTabDisplayType.Full: s=@"Full";break;
                case ContextualTabDisplayType.Merged: s = @"Merged"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        private void Write_RibbonTabSelector(string n, string ns, RibbonTabSelector o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonTabSelector))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            WriteAttribute("Rule", "", o.Rule);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("Tabs", "", o.RibbonSelectorTabs);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }

        private void Write_RibbonPanelSourceReference(string n, string ns, RibbonPanelSourceReference o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonPanelSourceReference))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID","", o.ElementID);
            WriteAttribute("PanelId","",o.PanelId);
            WriteAttribute("ResizeStyle", "", Write_RibbonPanelResizeStyle(o.ResizeStyle));
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }

        private string Write_RibbonItemSize(RibbonItemSize v) 
        {
            string s = null;
            switch (v) 
            {
                case RibbonItemSize.Standard: s = @"Standard"; break;
                case RibbonItemSize.Medium: s = @"Medium"; break;
                case RibbonItemSize.Large: s = @"Large"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        private void Write_RibbonRow(string n, string ns, RibbonRow o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonRow))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID","",o.ElementID);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            foreach (RibbonItem item in o.Items)
            {
                Write_RibbonItem(item);
            }
            WriteEndElement(o);
        }

        private string Write_SeparatorStyle(RibbonSeparatorStyle v) 
        {
            string s = null;
            switch (v) 
            {
                case RibbonSeparatorStyle.Line: s = @"Line"; break;
                case RibbonSeparatorStyle.Spacer: s = @"Spacer"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        private void Write_RibbonSeparator(string n, string ns, RibbonSeparator o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonSeparator))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID","",o.ElementID);
            WriteAttribute("Id","",o.Id);
            WriteAttribute("SeparatorStyle", "", Write_SeparatorStyle(o.SeparatorStyle));
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }

        private void Write_RibbonPanelBreak(string n, string ns, RibbonPanelBreak o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonPanelBreak))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID","",o.ElementID);
            WriteAttribute("Id","",o.Id);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }

        private void Write_RibbonCommandButton(string n, string ns, RibbonCommandButton o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonCommandButton))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID","",o.ElementID);
            WriteAttribute("Id","",o.Id);
            WriteAttribute("Text","",o.Text);
            WriteAttribute("ButtonStyle", "", Write_RibbonButtonStyle(o.ButtonStyle));
            WriteAttribute("MenuMacroID", "", o.MacroID);
            WriteAttribute("KeyTip", "", o.KeyTip);
            Write11_XlateString("GroupName", null, o.SerializedGroupName, false, false);
            Write11_XlateString("TooltipTitle", null, o.SerializedTooltipTitle, false, false);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }

        private void Write_RibbonButton(string n, string ns, RibbonButton o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonButton))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("Id", "", o.Id);
            WriteAttribute("Text", "", o.Text);
            WriteAttribute("ButtonStyle", "", Write_RibbonButtonStyle(o.ButtonStyle));
            WriteAttribute("KeyTip", "", o.KeyTip);
            Write11_XlateString("GroupName", null, o.SerializedGroupName, false, false);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }

        private void Write_RibbonToggleButton(string n, string ns, RibbonToggleButton o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonToggleButton))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("Id", "", o.Id);
            WriteAttribute("Text", "", o.Text);
            WriteAttribute("ButtonStyle", "", Write_RibbonButtonStyle(o.ButtonStyle));
            WriteAttribute("KeyTip", "", o.KeyTip);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }

        private string Write_GalleryDisplayMode(GalleryDisplayMode v) 
        {
            string s = null;
            switch (v) 
            {
                case GalleryDisplayMode.Window: s = @"Window"; break;
                case GalleryDisplayMode.ComboBox: s = @"ComboBox"; break;
                case GalleryDisplayMode.LargeButton: s = @"LargeButton"; break;
                case GalleryDisplayMode.StandardButton: s = @"StandardButton"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        private void Write_RibbonGalleryControl(string n, string ns, RibbonGalleryControl o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonGalleryControl))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("Id", "", o.Id);
            WriteAttribute("Text", "", o.Text);
            // Only write value if set explicitly
            
            
            if (! Double.IsNaN(o.MinWidth))
            {
                WriteAttribute("MinWidth", "", o.MinWidth.ToString());
            }
            if (!Double.IsNaN(o.MaxWidth))
            {
                WriteAttribute("MaxWidth", "", o.MaxWidth.ToString());
            }

            WriteAttribute("KeyTip", "", o.KeyTip);
            if(!String.IsNullOrEmpty(o.SmallImage))
                WriteAttribute("SmallImage", "", o.SmallImage);
            if (!String.IsNullOrEmpty(o.LargeImage))
                WriteAttribute("LargeImage", "", o.LargeImage);
            WriteAttribute("DisplayMode", "", Write_GalleryDisplayMode(o.DisplayMode));
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }

        private void Write_QuickAccessToolbarStandardItem(string n, string ns, QuickAccessToolbarStandardItem o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(QuickAccessToolbarStandardItem))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("Id","",o.Id);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }

        private void Write_RibbonControlBase(string n, string ns, RibbonControlBase o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonControlBase))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("Id", "", o.Id);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }

        private void Write_RibbonControl(string n, string ns, RibbonControl o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonControl))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("Id", "", o.Id);
            WriteAttribute("Text", "", o.Text);
            // Write these minwidth, maxwidth only if explicitly set
            if (!Double.IsNaN(o.MinWidth))
            {
                WriteAttribute("MinWidth", "", o.MinWidth.ToString());
            }
            if (!Double.IsNaN(o.MaxWidth))
            {
                WriteAttribute("MaxWidth", "", o.MaxWidth.ToString());
            }

            WriteAttribute("KeyTip", "", o.KeyTip);
            if(!String.IsNullOrEmpty(o.SmallImage))
                WriteAttribute("SmallImage", "", o.SmallImage);
            if (!String.IsNullOrEmpty(o.LargeImage))
                WriteAttribute("LargeImage", "", o.LargeImage);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }

        private void Write_RibbonRowPanel(string n, string ns, RibbonRowPanel o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonRowPanel))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("ResizeStyle", "", Write_RibbonRowPanelResizeStyle(o.ResizeStyle));
            WriteAttribute("ResizePriority", "", o.ResizePriority.ToString());
            WriteAttribute("TopJustify", "", o.TopJustify.ToString());
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            foreach (RibbonItem item in o.Items)
            {
                if (item is RibbonRow)
                    Write_RibbonRow("RibbonRow", null, item as RibbonRow, false, false);
            }
            WriteEndElement(o);
        }

        private string Write_RibbonRowPanelResizeStyle(RibbonRowPanelResizeStyle v) 
        {
            string s = null;
            switch (v) 
            {
                case RibbonRowPanelResizeStyle.DoNotResize: s = @"DoNotResize"; break;
                case RibbonRowPanelResizeStyle.NeverHideText: s = @"NeverHideText"; break;
                case RibbonRowPanelResizeStyle.NeverShrink: s = @"NeverShrink"; break;
                case RibbonRowPanelResizeStyle.NeverWrap: s = @"NeverWrap"; break;
                case RibbonRowPanelResizeStyle.None: s = @"None"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        private void Write_RibbonFoldPanel(string n, string ns, RibbonFoldPanel o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonFoldPanel))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID", "", o.ElementID);
            WriteAttribute("ResizeStyle", "", Write_RibbonFoldPanelResizeStyle(o.ResizeStyle));
            WriteAttribute("ResizePriority", "", o.ResizePriority.ToString());
            WriteAttribute("TopJustify", "", o.TopJustify.ToString());
            WriteAttribute("DefaultSize", "", Write_RibbonFoldPanelItemSize(o.DefaultSize));
            WriteAttribute("MaximumSize", "", Write_RibbonFoldPanelItemSize(o.MaximumSize));
            WriteAttribute("MinimumSize", "", Write_RibbonFoldPanelItemSize(o.MinimumSize));
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            foreach (RibbonItem item in o.Items)
            {
                Write_RibbonItem(item);
            }
            WriteEndElement(o);
        }

        private string Write_RibbonFoldPanelResizeStyle(RibbonFoldPanelResizeStyle v) 
        {
            string s = null;
            switch (v) 
            {
                case RibbonFoldPanelResizeStyle.DoNotResize: s = @"DoNotResize"; break;
                case RibbonFoldPanelResizeStyle.None: s = @"None"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        private string Write_RibbonFoldPanelItemSize(RibbonFoldPanelItemSize v) 
        {
            string s = null;
            switch (v) 
            {
                case RibbonFoldPanelItemSize.Small: s = @"Small"; break;
                case RibbonFoldPanelItemSize.Medium: s = @"Medium"; break;
                case RibbonFoldPanelItemSize.Large: s = @"Large"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        private string Write_RibbonSplitButtonListStyle(RibbonSplitButtonListStyle v) 
        {
            string s = null;
            switch (v) 
            {
                case RibbonSplitButtonListStyle.Icon: s = @"Icon"; break;
                case RibbonSplitButtonListStyle.IconText: s = @"IconText"; break;
                case RibbonSplitButtonListStyle.Descriptive: s = @"Descriptive"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        private string Write_RibbonSplitButtonBehavior(RibbonSplitButtonBehavior v) 
        {
            string s = null;
            switch (v) 
            {
                case RibbonSplitButtonBehavior.DropDownFollow: s = @"DropDownFollow"; break;
                case RibbonSplitButtonBehavior.DropDownNoFollow: s = @"DropDownNoFollow"; break;
                case RibbonSplitButtonBehavior.SplitFollow: s = @"SplitFollow"; break;
                case RibbonSplitButtonBehavior.SplitNoFollow: s = @"SplitNoFollow"; break;
                case RibbonSplitButtonBehavior.SplitFollowStaticText: s = @"SplitFollowStaticText"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        private string Write_RibbonButtonStyle(RibbonButtonStyle v)
        {
            string s = null;
            switch (v)
            {
                case RibbonButtonStyle.LargeWithText: s=@"LargeWithText";break;
                case RibbonButtonStyle.LargeWithHorizontalText: s = @"LargeWithHorizontalText"; break;
                case RibbonButtonStyle.SmallWithText: s = @"SmallWithText"; break;
                case RibbonButtonStyle.SmallWithoutText: s = @"SmallWithoutText"; break;
                default: s = ((long)v).ToString(); break;
            }
            return s;
        }

        private void Write_RibbonSplitButton(string n, string ns, RibbonSplitButton o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonSplitButton))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID","",o.ElementID);
            WriteAttribute("Id","",o.Id);
            // CommandName of holder replaced with CommandID and CommandType
            if (! String.IsNullOrEmpty(o.Command.CommandID))
            {
                WriteAttribute("CommandID", "", o.Command.CommandID);
                WriteAttribute("CommandType", "", Write_CommandType(o.Command.CommandType));
            }
            WriteAttribute("Text","",o.Text);
            WriteAttribute("KeyTip", "", o.KeyTip);
            WriteAttribute("SmallImage","",o.SmallImage);
            WriteAttribute("LargeImage","",o.LargeImage);
            WriteAttribute("Behavior", "", Write_RibbonSplitButtonBehavior(o.Behavior));
            WriteAttribute("ListStyle", "", Write_RibbonSplitButtonListStyle(o.ListStyle));
            WriteAttribute("ButtonStyle", "", Write_RibbonButtonStyle(o.ButtonStyle));
            WriteAttribute("Grouping","",System.Xml.XmlConvert.ToString(o.Grouping));
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            Write11_XlateString("Description", null, o.SerializedDescription, false, false);
            Write11_XlateString("TooltipTitle", null, o.SerializedTooltipTitle, false, false);
            foreach (RibbonItem item in o.Items)
            {
                Write_RibbonItem(item);
            }
            WriteEndElement(o);
        }

        private void Write_RibbonDataBoundDropDown(string n, string ns, RibbonDataBoundDropDown o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable)
                    WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                Type t = o.GetType();
                if (t == typeof(RibbonDataBoundDropDown))
                {
                    NullStatement();
                }
                else throw CreateUnknownTypeException(o);
            }
            WriteStartElement(n, ns, o);
            if (needType)
                WriteXsiType(n, null);
            if (String.IsNullOrEmpty(o.ElementID)) o.IssueUID();
            WriteAttribute("UID","",o.ElementID);
            WriteAttribute("Id","",o.Id);
            WriteAttribute("Text","",o.Text);
            WriteAttribute("SmallImage","",o.SmallImage);
            WriteAttribute("LargeImage","",o.LargeImage);
            WriteAttribute("ListStyle", "", Write_RibbonSplitButtonListStyle(o.ListStyle));
            WriteAttribute("ButtonStyle", "", Write_RibbonButtonStyle(o.ButtonStyle));
            WriteAttribute("KeyTip", "", o.KeyTip);
            Write3_Revision("Revision", null, o.CompatibilityRevision, false, false);
            Write3_Revision("ModifiedRev", null, o.Revision, false, false);
            WriteEndElement(o);
        }
    }
}
