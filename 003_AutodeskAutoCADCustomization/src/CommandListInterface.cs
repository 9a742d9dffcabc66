using System.Collections.Generic;
using Autodesk.AutoCAD;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Serves as an interface between CuiCommandListControl and the rest of
    /// CUI, abstracting away enums and everything that changes between AutoCAD
    /// and Custom Products.  Also acts as a place to store methods related to
    /// the command list that would otherwise clutter up document.cs.
    /// </summary>
    public class CommandListInterface
    {
        public CommandListInterface()
        {
        }

        #region Command List
        /// <summary>
        /// The filter tags the entry with its command group and macro type; the caller must
        /// subscribe to MacroNameChanged itself.
        /// </summary>
        private static void addCommandListEntryFromMacro(CommandList commandList, CustomizationSection resolver, CommandListFilter.CommandGroup commandGroup, MenuMacro menuMacro)
        {
            Macro macro = menuMacro.macro;
            MacroType macroType = macro.type;
            // The macro (maybe) doesn't belong exactly to the same CUI object as the
            // menu group; this is okay because the CommandListEntry should only be
            // created during the construction of command list in the UI.  A CommandListEntry 
            // shouldn't be constructed later on when a command is requested by another 
            // part of the program; the retrieved CommandListEntry should either
            // be given back to the UI or used immediately and ignored thereafter.
            CommandListFilter commandListFilter = new CommandListFilter(commandGroup, macroType);
            commandList.Add(new CommandListEntry(resolver, menuMacro, commandListFilter));
            // registering with macroNameChanged event should be done by the caller
        }

        // only used to pass to addCommandListEntryFromMacro
        private static void MacroGroupsPopulateHelper(MacroGroupCollection grps, CommandListControl clc, CustomizationSection cui, CommandList commandList)
        {
            CommandListFilter.CommandGroup commandListGroup;

            foreach (MacroGroup macroGroup in grps)
            {
                if (macroGroup.IsClassA())
                {
                    commandListGroup = clc.addCommandGroup(macroGroup.Parent.Name);
                }
                else
                {
                    commandListGroup = CommandListFilter.CommandGroup.User;
                }
                foreach (MenuMacro menuMacro in macroGroup.MenuMacros)
                {
                    Macro macro = menuMacro.macro;
                    addCommandListEntryFromMacro(commandList, (CustomizationSection)cui, commandListGroup, menuMacro);
                }
            }
            // hook up events after adding all command list entries
            grps.Owner.MacroNameChanged -= clc.updateEntry;
            grps.Owner.MacroNameChanged += clc.updateEntry;
        }

        // change command list to correspond to the specified CUI file
        public static void PopulateFromCUI(CommandListControl clc, CustomizationSection cui)
        {
            // With a null cui, or no macro groups, the existing entries are left unchanged and
            // only the New button is disabled.
            MacroGroupCollection grps = cui != null ? cui.MenuGroup.MacroGroups : null;
            if (grps != null)
            {  // We need to have created the CUI object 
                CommandList commandList = new CommandList();

                MacroGroupsPopulateHelper(grps, clc, cui, commandList);
                clc.SetEntries(commandList);
            }

            if (cui != null)
                clc.EnableNewButton(!cui.ReadOnly);
            else
                clc.EnableNewButton(false);
        }

        // set command list to entries from main cui, enterprise cui, and all
        // partial cuis loaded.  This is more intelligent than PopulateFromCUI(ClC),
        // which populates the command list according to a parameter, regardless
        // of whether the CUI files are currently loaded.
        public static void PopulateFromMainCuiAndAllPartialCuis(CommandListControl clc)
        {
            // The main file comes before the enterprise file, and each file's partials follow it,
            // so entries appear in that order; a null file is skipped along with its partials.
            CustomizationSection[]
                cuis = { Document.MainCuiFile, Document.EnterpriseCUIFile };
            CommandList commandList = new CommandList();
            // add entries from main cui & enterprise cui, then partials
            foreach (CustomizationSection cui in cuis)
            {
                if (cui != null)
                {
                    MacroGroupCollection grps = cui.MenuGroup.MacroGroups;
                    if (grps != null)
                    {
                        MacroGroupsPopulateHelper(grps, clc, cui, commandList);
                    }
                    System.Collections.ICollection partials = cui.getPartialCUIs();
                    foreach (CustomizationSection partial in partials)
                    {
                        MacroGroupCollection ptGrps = partial.MenuGroup.MacroGroups;
                        if (ptGrps != null)
                        {
                            MacroGroupsPopulateHelper(ptGrps, clc, partial, commandList);
                        }
                    }
                }
            }
            {
                // The main file owns the menu group and decides New-button state; the enterprise
                // file is used only when no main file is loaded.
                CustomizationSection theMainCuiFile = 
                    Document.MainCuiFile != null
                    ? Document.MainCuiFile
                    : Document.EnterpriseCUIFile;

                clc.menuGroup = theMainCuiFile != null ? theMainCuiFile.MenuGroup : null;
                clc.SetEntries(commandList);

                if (theMainCuiFile != null)
                    clc.EnableNewButton(!theMainCuiFile.ReadOnly);
                else
                    clc.EnableNewButton(false);
            }
        }

        // add a macro to main cui and in command list
        public static void AddNew(CommandListControl list, CustomizationSection cui)
        {
            MenuMacro menuMacro = cui.CreateNewMenuMacro();
            // Create an command list that corresponds to it
            CommandListFilter.CommandGroup commandListGroup = CommandListFilter.CommandGroup.User;
            addCommandListEntryFromMacro(list.Entries, cui, commandListGroup, menuMacro);

            list.UpdateGrid();
            list.ScrollToSingleUid(new UidPair(cui, menuMacro.ElementID));

            list.FireCommandDoubleClicked();
        }
        #endregion
    }
}
