using System;
using System.Windows.Forms;

using Autodesk.AutoCAD.Customization;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.AutoCAD.Interop.Customization;


namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Every combination of the following:
	///
	///          Ctrl\Cmd Comds           Controls
	/// All      All                      All
	/// Menu     Non-Cmd                  None
	/// User     User                     None
	/// Core     Core                     None
	/// Ent.     Ent.                     None
	/// Tbar     Tbar                     Tbar
	///  REVISED:     Tbar                     None
	///  REVISED:     Tbar Autocad Only        None
	///  REVISED:     Tbar Partial files       None
	/// Ribbon   Ribbon                   Ribbon
	///  REVISED:     Ribbon                   None
	///  REVISED:     Ribbon Autocad Only      None
	///  REVISED:     Ribbon Partial files     None
	/// Vert x   Vert x                   None
	/// </summary>
	public class CommandListFilter
	{
        [Flags]
		public enum ControlElement
		{
			Macro   = 1,
			Ribbon  = 2,
			Toolbar = 4
		}

		public CommandListFilter()
		{
			initNoControls();
		}

		public CommandListFilter(ControlElement controlElement)
		{
			initAny();
			m_controlElementFlags = (int) controlElement;
		}

		public CommandListFilter(CommandGroup command,
			MacroType mt)
		{
			m_commandGroup = command;
			m_controlElementFlags = (int) ControlElement.Macro;
			m_macroType   = mt;
		}

		/// <summary>
		/// Maps a zero-based vertical index onto the Vertical0 to Vertical19 members; an index of
		/// 20 or more gives a value with no named member.
		/// </summary>
		static public CommandGroup verticalCommandGroup(int i)
		{
			i += (int) CommandGroup.Vertical0;
			CommandGroup cg =
				(CommandGroup)Enum.Parse(typeof(CommandGroup), i.ToString());

			return cg;
		}

		/// <summary>
		/// Maps a combo-box position to a filter. Vertical entries are inserted at
		/// firstVerticalIndex, so later positions are shifted back by nVerticals: with verticals at
		/// 5 and 3 of them, position 9 is treated as 6. Positions with no case keep the no-controls
		/// defaults.
		/// </summary>
		public CommandListFilter(int comboBoxSelection,
			int firstVerticalIndex, int nVerticals)
		{
			initNoControls();

			// if selection is in verticals range
			if ((firstVerticalIndex <= comboBoxSelection) &&
				(comboBoxSelection < firstVerticalIndex + nVerticals))
			{
				m_commandGroup =
					verticalCommandGroup(
					comboBoxSelection - firstVerticalIndex);
			}
			else
			{
				if (firstVerticalIndex + nVerticals <= comboBoxSelection)
					comboBoxSelection -= nVerticals;

				switch (comboBoxSelection)
				{
					case 1: //( "All Commands contains All Controls"
						initAny();
						break;
					case 2: //"Custom Commands"
						m_commandGroup = CommandGroup.User;
						break;
					case 3: //"Toolbar Controls"
						m_controlElementFlags = (int) ControlElement.Toolbar;
						break;
					case 4: //"Ribbon Controls"
						m_controlElementFlags = (int) ControlElement.Ribbon;
						break;
					case 5: //"AutoCAD commands"
						m_macroType = MacroType.BuiltIn;
						break;
					case 6: //"AutoCAD Enterprise commands"
						m_macroType = MacroType.Enterprise;
						break;
					case 7: //"AutoCAD Custom commands"
						m_macroType = MacroType.CustomCui;
						break;
					case 8: //"AutoCAD Core Toolbar Flyouts"
						m_macroType = MacroType.CoreFlyout;
						break;
					case 9: //"AutoCAD Enterprise Toolbar Flyouts"
						m_macroType = MacroType.EntFlyout;
						break;
					case 10: //"AutoCAD Custom Toolbar Flyouts"
						m_macroType = MacroType.CustomFlyout;
						break;
					case 11: //"AutoCAD Core Toolbars"
						m_macroType = MacroType.CoreToolbar;
						break;
					case 12: //"AutoCAD Enterprise Toolbars"
						m_macroType = MacroType.EntToolbar;
						break;
					case 13: //"AutoCAD Custom Toolbars"
						m_macroType = MacroType.CustomToolbar;
						break;

					case 16:
						m_macroType = MacroType.MenuBarMenu;
						break;
				}
			}
		}

		/// <summary>
		/// Every condition must hold. The group must match unless this filter's group is Any, the
		/// two flag sets must share at least one bit, and the macro types must match. AnyMacro
		/// accepts every type except MenuBarMenu and PartialFileMacro, which show up only when a
		/// filter asks for them exactly.
		/// </summary>
		public bool Matches(CommandListFilter clEntry)
		{
			// result is false if not matching commands
			if ((clEntry.m_commandGroup != m_commandGroup) &&
			    (m_commandGroup != CommandGroup.Any))
				return false;

			// result is false if not matching controlElements
			if ((m_controlElementFlags & clEntry.m_controlElementFlags) == 0)
				return false;

			// result is true if matching macroTypes
			// or if filter is containing command sources (Any macro type),
			// being careful not to return true for MenuBarMenu or PartialFileMacro entries
			return (m_macroType == clEntry.m_macroType) ||
				( (m_macroType == MacroType.AnyMacro) &&
				  (clEntry.m_macroType != MacroType.MenuBarMenu) &&
				  (clEntry.m_macroType != MacroType.PartialFileMacro) );
		}

		public MacroType MacroType
		{
		    get { return m_macroType; }
		}

		public bool IsLegacy
		{
		    get { return (MacroType.MenuBarMenu == m_macroType); }
		}

		public bool IncludesAnyControls
		{
		    get { return ((m_controlElementFlags &
				((int)ControlElement.Ribbon | (int)ControlElement.Toolbar)) != 0); }
		}

		public enum CommandGroup
		{
			Any = 0, User, Vertical0, Vertical1, Vertical2, Vertical3, Vertical4,
			Vertical5, Vertical6, Vertical7, Vertical8, Vertical9, Vertical10,
			Vertical11, Vertical12, Vertical13, Vertical14, Vertical15,
			Vertical16, Vertical17, Vertical18, Vertical19
		}

		private void initAny()
		{
			m_commandGroup      = CommandGroup.Any;
			m_controlElementFlags = (int) ControlElement.Macro |
							(int) ControlElement.Toolbar |
							(int) ControlElement.Ribbon;
			m_macroType         = MacroType.AnyMacro;
		}

		private void initNoControls()
		{
			m_commandGroup      = CommandGroup.Any;
			m_controlElementFlags = (int) ControlElement.Macro;
			m_macroType         = MacroType.AnyMacro;
		}

		private int m_controlElementFlags;
		private CommandGroup m_commandGroup;
		private MacroType m_macroType;
	}
}
