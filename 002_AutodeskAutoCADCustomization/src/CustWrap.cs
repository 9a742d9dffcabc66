/*
 * Reads a customization file into a CustomizationSection, edits its contents, and writes it back
 * as a package. Open picks a reader by file extension: a package is read part by part, a single
 * XML file is deserialized whole and its old quick access toolbars are converted, and any other
 * file is fed to a token parser that calls BuildMenu once per token. While that parser runs,
 * BuildMenu builds menus, toolbars and macros from state held in fields: the current section,
 * pending aliases, the open menu containers and a stack of parent pop menus. Save and SaveAs first
 * validate the data and remove dangling references, then always write the package format, either
 * every part or only the parts marked modified. The class also keeps loaded partial CUIs keyed by
 * uppercased menu group name, each linked back to its parent. It also adds and removes workspace
 * entries for toolbars, pop menus and ribbon tabs across all workspaces, and tracks which elements
 * reference each macro UID.
 */
using Autodesk.AutoCAD.MNUParser;

using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Wraps MNUParser.  This class has the state for parsing a mnu file
	/// MNUParser calls back to methods in this class.
	/// </summary>
	internal class CustWrap
	{
		#region Constants and Converters

		#region Match heuristics

		/// <summary>
		/// Chooses how CreateMenuMacro looks for an existing macro to reuse. Lenient first tries
		/// name, command and type, then falls back to command and type alone. Strict, used by
		/// LegacyCreateMenuMacro, accepts only the name, command and type match.
		/// </summary>
		public enum MatchHeuristics
		{
			Lenient = 0x00,
			Strict = 0x01,
		}

		#endregion

		#endregion

		#region Fields

		/// <summary>
		/// Starting capacity for the conversion hashtables; it is only a sizing hint, and the
		/// tables grow past it as entries are added.
		/// </summary>
		private const	int		initArraySize	= 2000;	// this sets initial hash array to 2k

		/// <summary>
		/// Help strings from the HELPSTRINGS section of a legacy source, keyed by uppercased tag
		/// with XlateString values. It stays null until the first help string is parsed, and
		/// IsMigratingHelpStrings reports false in that state.
		/// </summary>
		private					System.Collections.Hashtable	m_migrateHelpStringsTable;

		/// <summary>
		///		key = UID
		///		value = Tag
		/// </summary>
		private					System.Collections.Hashtable	m_migrateUIDToTag;

		/// <summary>
		/// Macro group created when the MENUGROUP token is parsed, named after the group; BuildMenu
		/// puts new macros in it. While it is null, CreateMenuMacro falls back to the User group.
		/// </summary>
		private MacroGroup		currMacroGrp = null;
		/// <summary>
		/// Counter formatted into button macro names. It starts at 1 and is shared by every BUTTONS
		/// and AUX section, so numbering continues from one button group into the next instead of
		/// restarting.
		/// </summary>
		private int				btnCnt = 1;
		/// <summary>
		/// Decides, for every warning and error, whether it is shown in a message box or written as
		/// a message line.
		/// </summary>
		private bool			bShowMsgBox = true;
		private CustWrapMessages	messages = new CustWrapMessages();

		/// <summary>
		/// Maps a macro UID to an ArrayList of the elements that reference it. AddMacroRef and
		/// RemoveMacroRef maintain it, and updateMenuMacroUid reads it to repoint references.
		/// </summary>
		private System.Collections.Hashtable		m_macroRefTable = new System.Collections.Hashtable(initArraySize); // this sets initial hash array to 2k

		/// <summary>
		/// Keyed by getNameCommand, the lowercased name joined to the lowercased command. Only the
		/// first macro created for a key is stored, and later macros with the same key are not
		/// added.
		/// </summary>
		private System.Collections.Hashtable	nameAndCommandTable = new System.Collections.Hashtable(initArraySize);
		/// <summary>
		/// Set by each section or subsection header. The next item, or a blank line in a screen
		/// section, creates the container from aliasList and clears the flag, so that item defines
		/// the container rather than adding an entry to it.
		/// </summary>
		private bool										bNewSection = false;
		private System.Collections.Hashtable	acceleratorsTable = new System.Collections.Hashtable();

		/// <summary>
		/// Section whose items the ITEM_STRING tokens belong to. The initial BLANK_LINE value
		/// matches no case of the item switch, so items that come before any section header are
		/// ignored.
		/// </summary>
		private MenuSection							section = MenuSection.BLANK_LINE;
		/// <summary>
		/// Pop menu that receives items. When a submenu opens, the menu that was current is pushed
		/// on popStack and this field points to the submenu.
		/// </summary>
		private PopMenu								currPopMenu = null;
		private Toolbar								currToolbar = null;
		private ScreenMenu							currScreenMenu = null;
		private ImageMenu								currIconMenu = null;
		private TabletMenu							currTabletMenu = null;
		private ButtonGroup							currBtnGroup = null;
		/// <summary>
		/// Format string with a {0} slot, filled with btnCnt to name each button macro.
		/// </summary>
		private string									currBtnNamePrefix = null;
		/// <summary>
		/// Start line taken from a SUB_SECTION_LINE token and passed to the next ScreenMenu that is
		/// created.
		/// </summary>
		private int										startLine = 1;
		/// <summary>
		/// Collects the section label and any subsection labels until the container is created.
		/// Toolbar headers add nothing here; each toolbar takes its alias from its own definition
		/// line.
		/// </summary>
		private StringCollection					aliasList = new StringCollection();
		/// <summary>
		/// Parent pop menus of the submenus that are open. Closing a level pops one parent and
		/// links the submenu into it.
		/// </summary>
		private Stack									popStack = new Stack(10);
		/// <summary>
		/// Workspace set by UpdateWorkspace. UpdateESW, UpdateWSPop and UpdateWSToolbar do nothing
		/// while it is null, and UpdateWorkspaceComplete clears it.
		/// </summary>
		private Workspace								currWorkspace = null;
		/// <summary>
		/// Loaded partial CUIs keyed by getMenuGroupName, which is uppercase. The table uses the
		/// default comparer, so lookups are case-sensitive.
		/// </summary>
		private Hashtable								mPartialCUIs = new System.Collections.Hashtable();
		/// <summary>
		/// Image parts read from the open package, name to MenuPackage.ImageInfo, compared
		/// case-insensitively. GetLooseImagesFromPackage refills it after each open and after each
		/// save.
		/// </summary>
		private Hashtable								m_packagedImages = new Hashtable( new Util.CaseInsensitiveComparer() );
		/// <summary>
		/// Image changes waiting for the next package save, name to CachedImage. SaveLooseImages
		/// applies them and then empties the table.
		/// </summary>
		private Hashtable								mLooseImageCache = new Hashtable( new Util.CaseInsensitiveComparer() );
		/// <summary>
		/// Name of the fallback macro group. GetMacroGrpByName builds an in-memory group with this
		/// name when it is not in the collection.
		/// </summary>
		public static string UserMacroGrp = "User";
		/// <summary>
		/// Macro type parsed from the title of the current top-level pop menu, and passed to the
		/// macros of its items; it is Any when the title does not convert.
		/// </summary>
		private MacroType								currType = MacroType.Any;
		/// <summary>
		/// Complete list of package part names, set by the static constructor. It is used when no
		/// part list is given and as the reference length in IsPartialLoading.
		/// </summary>
		internal static string[]						_allPartsToLoad;
		/// <summary>
		/// Main CUI that this partial CUI belongs to; null for a main CUI. The add and remove
		/// methods of the partial table set and clear it.
		/// </summary>
		private CustWrap								mParentCUI;

		/// <summary>
		/// Records which legacy tag each new element UID came from, so LookupMigratedHelpString can
		/// go from UID to tag to help string. The table is created on the first call, even when the
		/// tag is empty.
		/// </summary>
		private void AddToMigrateMap( string uid, string tag )
		{
			if ( m_migrateUIDToTag == null )
				m_migrateUIDToTag = new System.Collections.Hashtable( initArraySize );

			if ( Util.IsEmpty( tag ) )
				return;

			// Tags are uppercased to match the help string keys. Hashtable.Add throws if the same
			// UID is recorded twice.
			m_migrateUIDToTag.Add( uid, tag.ToUpper() );
		}

		/// <summary>
		/// True only when at least one help string has been collected.
		/// </summary>
		public bool IsMigratingHelpStrings()
		{
			if ( m_migrateHelpStringsTable != null && m_migrateHelpStringsTable.Count > 0 )
				return true;

			return false;
		}

		/// <summary>
		/// Both tables must exist before this is called: indexing a table that is still null
		/// throws. An unmapped UID returns null, and a tag that has no help string also returns
		/// null.
		/// </summary>
		internal XlateString LookupMigratedHelpString( string uid )
		{
			string tag = (string) m_migrateUIDToTag[uid];
			if ( tag == null )
				return null;

			return (XlateString) m_migrateHelpStringsTable[tag];
		}

		#endregion

		/// <summary>
		/// One pending image change for the package. An image built from a path has its file bytes
		/// copied into the part. An image built from a bitmap is written as a BMP. Add writes the
		/// part only when it is absent, and any other action deletes the part if it exists.
		/// </summary>
		internal class CachedImage
		{
			public enum ActionType
			{
				Add,
				Remove,
				/// <summary>
				/// Same value as Remove, so SaveLooseImages treats both names as a delete.
				/// </summary>
				Delete = Remove
			}

			public CachedImage( string name, string fullPathName, ActionType action )
			{
				Name = name;
				PathName = fullPathName;
				Bitmap = null;
				Action = action;
			}

			/// <summary>
			/// PathName is left empty, which makes SaveLooseImages skip the file copy and write the
			/// bitmap instead.
			/// </summary>
			public CachedImage( string name, Bitmap bitmap, ActionType action )
			{
				Name = name;
				PathName = String.Empty;
				Bitmap = bitmap;
				Action = action;
			}

			public string Name { get; private set; }
			public string PathName { get; private set; }
			public Bitmap Bitmap { get; private set; }
			/// <summary>
			/// Action is the only property that can be changed after construction.
			/// </summary>
			public ActionType Action { get; set; }

		}

		#region Converters and constants

		/// <summary>
		/// Copies of the section's extension constants. They decide which reader Open uses and
		/// which extension Save forces.
		/// </summary>
		private static string	EXTENSION_XML	= CustomizationSection.EXTENSION_XML;
		private static string	EXTENSION_OPC	= CustomizationSection.EXTENSION_OPC;

		private CustomizationSection	_CustomizationSection;

		#endregion


		/// <summary>
		/// Wraps MNUParser.  This class has the state for parsing a mnu file
		/// MNUParser calls back to methods in this class.
		/// </summary>
		internal CustWrap( CustomizationSection custSection )
		{
			// Only binds the section; nothing is read until Open is called.
			_CustomizationSection = custSection;
		}

		/// <summary>
		/// Opens a CUI, the db only contains things that are in the CUI.
		/// </summary>
		private void	ConstructorGuts( string fileName, string[] partsToLoad )
		{
			// Check to see if the file to open exists... we won't get an exception from
			// the library so we need to check this ourselves
			if ( !File.Exists( fileName ) )
				throw new System.IO.FileNotFoundException();

			// The existence check runs first, so a missing file throws FileNotFoundException and
			// never reaches Open or its error handlers.
			Open( fileName, partsToLoad );
		}

		internal CustomizationSection	customizationSection
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return _CustomizationSection;
			}
		}

		#region QAT standard item mapping

		/// <summary>
		/// Maps old toolbar button macro IDs to quick access toolbar standard item IDs. ContainsKey
		/// uses the default comparer, so the keys are case-sensitive.
		/// </summary>
		private static Dictionary<string, string>	_QATStandardItemMapping	= new Dictionary<string, string>();
		static CustWrap()
		{
			// OpenMenuPackage reads the parts in this order. The part names written by
			// SaveToMenuPackageFormat are separate literals and have to match these.
			_allPartsToLoad = new string[] {
					"Header.cui",
					"WorkspaceRoot.cui",
					"MenuGroup.cui",
					"AcceleratorRoot.cui",
					"OverrideRoot.cui",
					"MouseButtonRoot.cui",
					"PopMenuRoot.cui",
					"ToolbarRoot.cui",
					"DoubleClickRoot.cui",
					"QuickPropertiesRoot.cui",
					"RolloverTooltipRoot.cui",
					"RibbonRoot.cui",
					"QuickAccessToolbarRoot.cui",
					"ToolPanelRoot.cui",
					"PanelSetRoot.cui",
					"ScreenMenuRoot.cui",
					"ImageMenuRoot.cui",
					"TabletMenuRoot.cui",
					"DigitizerButtonRoot.cui",
					"LSPFiles.cui"
			};

			_QATStandardItemMapping.Add( "ID_QNew", "AcQATNew" );
			_QATStandardItemMapping.Add( "ID_Open", "AcQATOpen" );
			_QATStandardItemMapping.Add( "ID_Save", "AcQATSave" );
			_QATStandardItemMapping.Add( "ID_Print", "AcQATPlot" );
			_QATStandardItemMapping.Add( "ID_U", "AcQATUndo" );
			_QATStandardItemMapping.Add( "ID_Redo", "AcQATRedo" );
			_QATStandardItemMapping.Add( "ID_Matchprop", "AcQATMatchProp" );
			_QATStandardItemMapping.Add( "ID_Pub", "AcQATPublish" );
			_QATStandardItemMapping.Add( "ID_Preview", "AcQATPlotPrev" );
			_QATStandardItemMapping.Add( "ID_Ai_propch", "AcQATProperties" );
			_QATStandardItemMapping.Add( "ID_SSMPalette", "AcQATSSM" );
			_QATStandardItemMapping.Add( "ID_Render", "AcQATRender" );
		}

		#endregion

		#region Wrapper functions

		#region open
		/// <summary>
		/// Opens a CUI, the db only contains things that are in the CUI.
		/// </summary>
		internal CustWrap( string fileName, CustomizationSection custSection, string[] partsToLoad )
		{
			_CustomizationSection = custSection;
			ConstructorGuts( fileName, partsToLoad );
		}

		/// <summary>
		/// Opens a CUI, and specifies whether to show a msgbox on errs, mainly used at runtime
		/// </summary>
		internal CustWrap( string fileName, bool showMsgBox, CustomizationSection custSection, string[] partsToLoad )
		{
			_CustomizationSection = custSection;
			bShowMsgBox = showMsgBox;
			ConstructorGuts( fileName, partsToLoad );
		}
		#endregion open


		/// <summary>
		/// returns true if the list of parts to load is less then all of the parts in the cui file
		/// </summary>
		/// <param name="partsToLoad"></param>
		/// <returns></returns>
		internal static bool IsPartialLoading( string[] partsToLoad )
		{
			// Compares only the number of names, not the names themselves. With 20 entries in the
			// full list, any 20 names count as a full load and 3 names count as partial; null or
			// empty also counts as full.
			if ( partsToLoad == null || partsToLoad.Length == 0 )
				return false;

			if ( _allPartsToLoad.Length == partsToLoad.Length )
				return false;

			return true;
		}

		/// <summary>
		/// Reads from CUIFileName, which Open has already set to the same path. A single CUIParser
		/// deserializes every part into the section. Parts that are missing from the package return
		/// no stream and are skipped. Read and access errors become FileOpenException; any other
		/// error is reported and null is returned.
		/// </summary>
		private string OpenMenuPackage( string fileName, string[] partsToLoad )
		{
			MenuPackage mp = null;
			System.IO.Stream stream = null;
			try
			{
				mp = new MenuPackage();
				mp.OpenPackageForRead( _CustomizationSection.CUIFileName );
				// A package that cannot be opened is handled as an access error, so the caller
				// gets the file-access message.
				if ( !mp.IsOpen )
					throw new System.UnauthorizedAccessException();

				CUIParser ser = new CUIParser( _CustomizationSection );

				// A null or empty list loads every part in _allPartsToLoad.
				string[]	partsToLoadUsed = ( partsToLoad == null || partsToLoad.Length == 0 )
						? _allPartsToLoad  // using the all paarts
						: partsToLoad;

				foreach ( string partName in partsToLoadUsed )
				{
					stream = mp.GetPartStreamForRead( partName );

					if ( stream != null )
					{
						ser.Deserialize( stream );
						stream.Close();
						// Clearing the stream after Close lets the finally block tell a completed
						// part from one whose deserialization threw.
						stream = null;
					}

				}

				// Runs while the package is still open; GetLooseImagesFromPackage does nothing on
				// a closed package.
				GetLooseImagesFromPackage( mp );

				// The section's read-only flag follows the file's ReadOnly attribute.
				_CustomizationSection.ReadOnly_Internal =
						(File.GetAttributes( _CustomizationSection.CUIFileName ) & FileAttributes.ReadOnly) == FileAttributes.ReadOnly;

				return _CustomizationSection.CUIFileName;
			}
			catch ( IOException ioex )
			{
				string msg = LocalAPIResources.GetString( "MSG_FileReadError" );
				msg = string.Format( msg, Path.GetFileName( _CustomizationSection.CUIFileName ) );

				throw new FileOpenException( msg, ioex );

			}
			catch ( UnauthorizedAccessException uaex )
			{
				string msg = LocalAPIResources.GetString( "MSG_FileAccessError" );
				msg = string.Format( msg, Path.GetFileName( _CustomizationSection.CUIFileName ) );

				throw new FileOpenException( msg, uaex );
			}
			catch ( Exception ex )
			{
				// Catch-all: the error text comes from the exception message, and the caller gets
				// null instead of an exception.
				string msg = LocalAPIResources.GetString( "MSG_UnknownError" );
				msg = String.Format( msg, ex.Message );

				if ( bShowMsgBox )
					messages.Show( msg, LocalAPIResources.GetString( "MSG_UnknownErrorTitle" ) );
				else
					messages.WriteMessage( msg );

				return null;
			}
			finally
			{
				// The finally block also runs when a FileOpenException is thrown, so the stream
				// and the package are released on every path.
				if ( stream != null )
					stream.Close();  // this will be not null if we got an error, fine even if closed twice

				if ( mp != null )
					mp.Dispose();
			}
		}

		/// <summary>
		/// Reads a single XML file with shared read access. This is the only reader that runs
		/// ConvertOldStyleQATs, which turns old quick access toolbars stored as plain toolbars into
		/// the newer form.
		/// </summary>
		private string OpenCui( string fileName )
		{
			FileStream fileStream = null;
			try
			{
				fileStream = new FileStream( _CustomizationSection.CUIFileName, FileMode.Open, FileAccess.Read, FileShare.Read );

				XmlSerializer custSerializer = new CUIParser( _CustomizationSection );

				custSerializer.Deserialize( fileStream );
				fileStream.Close();

				ConvertOldStyleQATs();

				_CustomizationSection.ReadOnly_Internal =
						(File.GetAttributes( _CustomizationSection.CUIFileName ) & FileAttributes.ReadOnly) == FileAttributes.ReadOnly;

				return _CustomizationSection.CUIFileName;
			}
			catch ( IOException ioex )
			{
				string msg = LocalAPIResources.GetString( "MSG_FileReadError" );
				msg = string.Format( msg, Path.GetFileName( _CustomizationSection.CUIFileName ) );
				// There is no finally block here, so each handler closes the stream itself before
				// throwing or returning.
				if ( fileStream != null )
					fileStream.Close();

				throw new FileOpenException( msg, ioex );

			}
			catch ( UnauthorizedAccessException uaex )
			{
				string msg = LocalAPIResources.GetString( "MSG_FileAccessError" );
				msg = string.Format( msg, Path.GetFileName( _CustomizationSection.CUIFileName ) );
				if ( fileStream != null )
					fileStream.Close();

				throw new FileOpenException( msg, uaex );
			}
			catch ( Exception ex )
			{
				if ( fileStream != null )
					fileStream.Close();

				string msg = LocalAPIResources.GetString( "MSG_UnknownError" );
				msg = String.Format( msg, ex.Message );

				if ( bShowMsgBox )
					messages.Show( msg, LocalAPIResources.GetString( "MSG_UnknownErrorTitle" ) );
				else
					messages.WriteMessage( msg );

				return null;
			}
		}

		/// <summary>
		/// Reads legacy menu source. The static IsParsing flag is set for the length of the parse.
		/// BuildMenu is registered as the callback, and the parser then calls it once per token.
		/// After a successful parse, CUIFileName is switched to the package extension, so the next
		/// Save writes a package next to the source.
		/// </summary>
		private string OpenMnu( string fileName )
		{
			try
			{
				CustomizationSection.IsParsing = true;

				InitParser( _CustomizationSection.CUIFileName );

				Parser parser = new Parser();
				// A false result is turned into an IOException, so it ends up as a
				// FileOpenException carrying the read-error message.
				if ( !parser.OnOpenMenuSource( _CustomizationSection.CUIFileName ) )
					throw new IOException();  // let the common handler take care of this

				// If the source ends while submenus are still open, they are linked into their
				// parents here.
				if ( currPopMenu != null )
					TerminateAllOpenSubMenus();

				// Only the name in memory changes; no file is written until Save.
				_CustomizationSection.CUIFileName = Path.ChangeExtension( _CustomizationSection.CUIFileName, EXTENSION_OPC );

				CustomizationSection.IsParsing = false;
			}
			catch ( FileSaveException )  // throw the error on... do not want to use the catch all
			{
				// A FileSaveException raised during parsing passes through unchanged instead of
				// being wrapped by the catch-all below.
				throw;
			}
			catch ( IOException ioex )
			{
				string msg = LocalAPIResources.GetString( "MSG_FileReadError" );
				msg = string.Format( msg, Path.GetFileName( _CustomizationSection.CUIFileName ) );

				throw new FileOpenException( msg, ioex );

			}
			catch ( UnauthorizedAccessException uaex )
			{
				string msg = LocalAPIResources.GetString( "MSG_FileAccessError" );
				msg = string.Format( msg, Path.GetFileName( _CustomizationSection.CUIFileName ) );

				throw new FileOpenException( msg, uaex );
			}
			catch ( Exception ex )
			{
				string msg = String.Format( LocalAPIResources.GetString( "CSTW_Conv_Exception" ), ex.ToString() );

				// With message boxes off, only the failure title is written, not the exception
				// text.
				if ( bShowMsgBox )
					messages.Show( msg, LocalAPIResources.GetString( "CSTW_Conv_FailureTitle" ) );
				else
					messages.WriteMessage( LocalAPIResources.GetString( "CSTW_Conv_FailureTitle" ) );

				return null;
			}
			finally
			{
				CustomizationSection.IsParsing = false;
			}

			// Reached only on success, because every handler either throws or returns null.
			return _CustomizationSection.CUIFileName;
		}

		#endregion
		/// <summary>
		/// Stores the path in CUIFileName first, because each reader works from that property. The
		/// extension is compared case-insensitively. Anything other than the package or XML
		/// extension, including no extension at all, goes to the legacy parser.
		/// </summary>
		internal string Open( string fileName, string[] partsToLoad )
		{
			_CustomizationSection.CUIFileName = fileName;

			string ext = Path.GetExtension( _CustomizationSection.CUIFileName );
			if ( string.Compare( ext, EXTENSION_OPC, true ) == 0 )
			{
				return OpenMenuPackage( fileName, partsToLoad );
			}
			else if ( string.Compare( ext, EXTENSION_XML, true ) == 0 )
			{
				return OpenCui( fileName );
			}
			else
			{
				return OpenMnu( fileName );
			}
		}


		#region MNUParser callback function

		/// <summary>
		/// commands for MNUParser
		/// </summary>
		private enum MenuSection
		{
			/// <summary>
			/// These values have to equal the token codes the parser passes in nNewToken, because
			/// BuildMenu casts that number directly to this type.
			/// </summary>
			BUTTON_SECTION				= 0x102,
			AUX_SECTION					= 0x103,
			POP_SECTION					= 0x104,
			IMAGE_SECTION				= 0x105,
			SCREEN_SECTION				= 0x106,
			TABLET_SECTION				= 0x107,
			MENUGROUP_SECTION			= 0x108,
			USER_SECTION				= 0x109,
			SUB_SECTION_LINE			= 0x10A,
			SUB_SECTION					= 0x10B,
			TAG							= 0x10C,
			/// <summary>
			/// Besides being a token, BLANK_LINE is the starting value of the section field,
			/// meaning no section yet.
			/// </summary>
			BLANK_LINE					= 0x10D,
			EXEC_STRING					= 0x10E,
			ACCELERATORS_SECTION		= 0x10F,
			HELPSTRINGS_SECTION			= 0x110,
			TOOLBARS_SECTION			= 0x111,
			ITEM_STRING					= 0x11b,
		}

		/// <summary>
		/// Registers the parser callback and sets the file to parse.
		/// </summary>
		private bool InitParser( string fileName )
		{
			// Has to run before the parser opens the source, because tokens are delivered only
			// through this callback.
			MenuBuilder.SetCallback( new MenuCallback( BuildMenu ) );
			_CustomizationSection.CUIFileName = fileName;
			return true;
		}

		/// <summary>
		/// Run by Save before anything is written, and it always returns true. Dangling submenu
		/// references are removed before empty menus are searched for. A reference to a missing
		/// menu counts as content in IsPopMenuEmpty, so removing it first lets a menu that holds
		/// only such references be reported as empty.
		/// </summary>
		private bool FileValidation()
		{
			findAndFixBrokenSubMenus();

			findAndFixBrokenToolbarFlyouts();

			verifyAndFixDashboardPanels();

			System.Collections.ArrayList emptyMenus = FindEmptyPopMenus();
			// At most five messages are produced: with eight empty menus, only the first five in
			// collection order are reported.
			for ( int i = 0; i < emptyMenus.Count && i < 5; i++ )
			{
				PopMenu pm = emptyMenus[i] as PopMenu;
				string msg = null;
				if ( pm != null && pm.TopLevelMenu )
				{
					msg = String.Format( LocalAPIResources.GetString( "MSG_EmptyTopLevelPulldownMenu" ), pm.Name );
				}
				else if ( pm != null && pm.TopLevelMenu == false )
				{
					// An empty submenu that some top-level menu can reach is only reported. One
					// that no top-level menu reaches is reported as unreferenced and removed from
					// the group.
					PopMenu topLevel = findTopLevelMenu( pm );
					if ( topLevel != null )
					{
						msg = String.Format( LocalAPIResources.GetString( "MSG_EmptyPulldownMenu" ), pm.Name );
					}
					else
					{
						msg = String.Format( LocalAPIResources.GetString( "MSG_UnreferencedMenu" ), pm.Name );
						// remove the menu from the group
						customizationSection.MenuGroup.PopMenus.Remove( pm );
					}
				}
				if ( bShowMsgBox )
					messages.Show( msg, LocalAPIResources.GetString( "MSG_EmptyPulldownMenuTitle" ) );
				else
					messages.WriteMessage( msg + "\n" );
			}

			return true;
		}

		/// <summary>
		/// The two lists are shared across all menus, so each submenu is evaluated at most once,
		/// however many menus refer to it.
		/// </summary>
		private ArrayList FindEmptyPopMenus()
		{
			ArrayList empties = new ArrayList();
			ArrayList nonEmpties = new ArrayList();

			foreach ( PopMenu pm in customizationSection.MenuGroup.PopMenus )
			{
				IsPopMenuEmpty( pm, empties, nonEmpties );
			}

			return empties;
		}

		/// <summary>
		/// A menu is empty when every item is a submenu reference and every referenced submenu is
		/// itself empty. For example, if A holds only a reference to B and B has no items, both are
		/// empty. A plain item, or a reference whose target is missing (a null target returns
		/// false), makes the menu non-empty. A menu whose item collection is null counts as empty.
		/// </summary>
		private bool IsPopMenuEmpty( PopMenu pop, ArrayList empties, ArrayList nonEmpties )
		{
			if ( pop == null )
				return false;
			if ( nonEmpties.Contains( pop ) )
				return false;
			if ( empties.Contains( pop ) )
				return true;

			bool isEmpty = true;

			if ( pop.PopMenuItems != null )
			{
				// The loop does not stop at the first non-empty item, so every referenced submenu
				// is evaluated and recorded in the lists.
				for ( int i = pop.PopMenuItems.Count - 1; i >= 0; i-- )
				{
					PopMenuRef menuRef = pop.PopMenuItems[i] as PopMenuRef;
					if ( menuRef == null || (menuRef != null && IsPopMenuEmpty( getPopMenu( menuRef.MenuReference ), empties, nonEmpties ) == false) )
						isEmpty = false;
				}
			}

			if ( isEmpty )
				empties.Add( pop );
			else
				nonEmpties.Add( pop );

			return isEmpty;
		}

		/// <summary>
		/// Finds the first menu that holds a reference to the submenu and climbs through that
		/// menu's own parents until it reaches a top-level menu. Returns null when no menu
		/// references the submenu. Only the first referencing menu found is followed.
		/// </summary>
		private PopMenu findTopLevelMenu( PopMenu submenu )
		{
			PopMenuCollection pmColl = customizationSection.MenuGroup.PopMenus;

			foreach ( PopMenu pm in pmColl )
			{
				foreach ( PopMenuItemBase pmb in pm.PopMenuItems )
				{
					PopMenuRef pmr = pmb as PopMenuRef;
					if ( pmr != null && pmr.MenuReference == submenu.ElementID )
					{
						if ( pmr.Parent.TopLevelMenu )
							return pmr.Parent;
						else
							return findTopLevelMenu( pmr.Parent );
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Works in three passes. Toolbars whose ID starts with ID_QAT are converted and removed.
		/// Workspace toolbar entries with such IDs are dropped. Each workspace is then linked to a
		/// matching converted quick access toolbar. IsParsing is set for the duration. Any
		/// exception is swallowed, so whatever was converted before the failure stays.
		/// </summary>
		private void ConvertOldStyleQATs()
		{
			if ( (_CustomizationSection == null) || (_CustomizationSection.MenuGroup == null) )
				return;
			try
			{
				CustomizationSection.IsParsing = true;
				int i;
				for ( i = 0; i < _CustomizationSection.MenuGroup.Toolbars.Count; i++ )
				{
					// IndexOf equal to 0 means a prefix match: ID_QATDrafting qualifies, while an
					// ID with ID_QAT in the middle does not.
					if ( _CustomizationSection.MenuGroup.Toolbars[i].ElementID.IndexOf( "ID_QAT" ) == 0 )
					{
						QuickAccessToolbar newQAT = ConvertOldStyleQAT( _CustomizationSection.MenuGroup.Toolbars[i] );
						if ( newQAT != null )
							_CustomizationSection.MenuGroup.QuickAccessToolbars.Add( newQAT );

						// The index steps back after RemoveAt so the element that moved into slot
						// i is checked: removing index 2 of 5 moves the old index 3 into 2.
						_CustomizationSection.MenuGroup.Toolbars.RemoveAt( i );

						// last item, to be consist
						i--;
					}
				}

				int j;
				foreach ( Workspace ws in _CustomizationSection.Workspaces )
				{
					for ( j = 0; j < ws.WorkspaceToolbars.Count; j++ )
					{
						if ( ws.WorkspaceToolbars[j].ToolbarId.IndexOf( "ID_QAT" ) == 0 )
						{
							ws.WorkspaceToolbars.RemoveAt( j );

							// last item, to be consist
							j--;
						}
					}
				}

				//
				// migrating qat settings from 2009 before a better integration of the ribbon workspaces
				foreach ( Workspace ws in _CustomizationSection.Workspaces )
				{
					// Acts when the workspace has no quick access toolbar entry, or has one that
					// names a toolbar ID. An entry with an empty ID is left as it is.
					if ( (ws.WorkspaceQuickAccessToolbar == null) || !String.IsNullOrEmpty( ws.WorkspaceQuickAccessToolbar.ToolbarId ) )
					{
						// ConvertOldStyleQAT turns ID_QATxyz into QAT_xyz, so a workspace whose
						// ElementID is xyz picks up that toolbar.
						string qatId = "QAT_" + ws.ElementID;
						QuickAccessToolbar qat = null;
						foreach ( QuickAccessToolbar qatCandidate in _CustomizationSection.MenuGroup.QuickAccessToolbars )
						{
							if ( qatCandidate.ElementID == qatId )
							{
								qat = qatCandidate;
								break;
							}
						}
						if ( qat != null )
						{
							WorkspaceQuickAccessToolbar tb = new WorkspaceQuickAccessToolbar( ws, qat );
							tb.MenuGroup = _CustomizationSection.MenuGroup.Name;
							ws.WorkspaceQuickAccessToolbar = tb;
						}

					}
				}
			}
			catch ( System.Exception )
			{
			}
			finally
			{
				// IsParsing is cleared even when a pass threw.
				CustomizationSection.IsParsing = false;
			}
		}

		/// <summary>
		/// Builds the new ID from the text after the ID_QAT prefix. Only ToolbarButton items are
		/// carried over; flyouts and controls are dropped. A button whose macro ID is in the
		/// standard mapping becomes a standard item, and any other button becomes a command button.
		/// Buttons whose conversion returns null are skipped.
		/// </summary>
		private QuickAccessToolbar ConvertOldStyleQAT( Toolbar tb )
		{
			if ( string.IsNullOrEmpty( tb.ElementID ) || tb.ElementID.IndexOf( "ID_QAT" ) != 0 )
				return null;

			string uid = tb.ElementID;
			// old format is "ID_QAT<workspace>", the new id keeps the part after the prefix
			uid = "QAT_" + uid.Substring( "ID_QAT".Length );
			Revision qatModifiedRevision = new Revision( tb.ModifiedRevision );
			// For a toolbar the user has not modified, the third revision component is reset to 0;
			// major and minor are kept.
			if ( !tb.UserModified() )
				qatModifiedRevision = new Revision( qatModifiedRevision.MajorVersion, qatModifiedRevision.MinorVersion, 0 );	// QAT has the same revision as 2009 if it's not modified

			QuickAccessToolbar tb2 = new QuickAccessToolbar( this._CustomizationSection.MenuGroup, qatModifiedRevision );
			tb2.ElementID = uid;

			// toolbar buttons
			foreach ( ToolbarItemBase tbItem in tb.ToolbarItems )
			{
				RibbonItem item = null;
				if ( tbItem is ToolbarButton )
				{
					ToolbarButton tbButton = tbItem as ToolbarButton;

					if ( _QATStandardItemMapping.ContainsKey( tbButton.MacroID ) )
						item = ConvertToolbarButtonToStandardItem( tbButton );
					else
						item = ConvertToolbarButtonToRibbonCommandButton( tbButton );

					if ( item != null )
						tb2.RibbonItems.Add( item );
				}
			}

			return tb2;
		}

		private RibbonItem ConvertToolbarButtonToStandardItem( ToolbarButton btn )
		{
			if ( btn == null )
				return null;

			QuickAccessToolbarStandardItem item = new QuickAccessToolbarStandardItem( btn.Parent );
			// The standard item ID comes only from the static mapping; the button's macro is not
			// copied.
			item.Id = _QATStandardItemMapping[btn.MacroID];

			return item;
		}

		/// <summary>
		/// The element ID gets the ID_QAT prefix: TBB_Line becomes ID_QATLine, and Foo becomes
		/// ID_QATFoo. The macro is looked up by ID in the macro groups, falling back to the
		/// button's own reference. With neither, null is returned and the button is dropped. The
		/// item takes its text from the macro name and points at a clone of the macro rather than
		/// the original.
		/// </summary>
		private RibbonItem ConvertToolbarButtonToRibbonCommandButton( ToolbarButton btn )
		{
			if ( btn == null )
				return null;

			RibbonCommandButton item = new RibbonCommandButton();

			// elementID
			if ( btn.ElementID.IndexOf( "TBB_" ) == 0 )
				item.ElementID = "ID_QAT" + btn.ElementID.Substring( "TBB_".Length );
			else
				item.ElementID = "ID_QAT" + btn.ElementID;

			// menu macro
			MenuMacro mm = _CustomizationSection.MenuGroup.MacroGroups.FindMenuMacro( btn.MacroID );
			if ( mm == null )
				mm = btn.MenuMacroReference;
			if ( mm == null )
				return null;

			// text
			item.Text = mm.macro.Name;

			// macro
			MenuMacro newMacro = _CustomizationSection.CloneMenuMacro( mm, true );
			// The clone's ID is used, so the command button refers to the copy made by
			// CloneMenuMacro.
			item.MacroID = newMacro.ElementID;

			return item;
		}

		// do a final check against toolpanels before save
		private void verifyAndFixDashboardPanels()
		{
			// Only the first panel set is examined. A tool panel counts as used when a panel names
			// it as upper or lower, or when a flyout inside such a panel points to it by alias.
			// Flyouts whose target cannot be found are collected for removal.
			ArrayList usedTcs = new ArrayList();
			ArrayList unusedTcs = new ArrayList();
			ArrayList unusedFlyouts = new ArrayList();
			ArrayList nonExistingFlyoutsPanels = new ArrayList();
			// With no panel sets, nothing is marked used, so the loop further down removes every
			// tool panel.
			if ( customizationSection.MenuGroup.PanelSets.Count > 0 )
			{
				foreach ( Panel pnl in customizationSection.MenuGroup.PanelSets[0].Panels )
				{
					ToolPanel upper = pnl.UpperToolPanel;
					// Set when the panel has no upper tool panel: an existing lower one is moved
					// up, and with no lower one the whole panel is removed.
					bool moveLower = false;
					if ( upper != null )
					{
						usedTcs.Add( upper );

						foreach ( ToolbarItemBase tb in upper.ToolbarItems )
						{
							ToolbarFlyout tf = tb as ToolbarFlyout;
							if ( tf != null )
							{
								ToolPanel tf_tp = customizationSection.MenuGroup.ToolPanels.FindToolPanelWithAlias( tf.ToolbarReference );
								if ( tf_tp == null )
									unusedFlyouts.Add( tf );
								else
									usedTcs.Add( tf_tp );
							}
						}
					}
					else
						moveLower = true;

					ToolPanel lower = pnl.LowerToolPanel;
					if ( lower != null )
					{
						usedTcs.Add( lower );

						foreach ( ToolbarItemBase tb in lower.ToolbarItems )
						{
							ToolbarFlyout tf = tb as ToolbarFlyout;
							if ( tf != null )
							{
								ToolPanel tf_tp = customizationSection.MenuGroup.ToolPanels.FindToolPanelWithAlias( tf.ToolbarReference );
								if ( tf_tp == null )
									unusedFlyouts.Add( tf );
								else
									usedTcs.Add( tf_tp );
							}
						}

						if ( moveLower )
						{
							// The lower panel becomes the upper one and the lower slot is cleared,
							// so a panel never holds only a lower half.
							pnl.UpperPanel = pnl.LowerPanel;
							pnl.LowerPanel = null;
						}
					}
					else
					{
						// can't have a Panel with no Tool palettes.  So either we remove it completely or we
						// move upper to lower
						if ( moveLower )
							nonExistingFlyoutsPanels.Add( pnl );
						else
							pnl.LowerPanel = null;
					}
				}
			}

			// find unused toolpalettes
			foreach ( ToolPanel tp in customizationSection.MenuGroup.ToolPanels )
			{
				// Every tool panel not collected above is removed, including ones reachable only
				// through flyouts in panels that were themselves reached through a flyout.
				if ( !usedTcs.Contains( tp ) )
					unusedTcs.Add( tp );
			}

			// remove them
			for ( int i = unusedTcs.Count - 1; i >= 0; i-- )
			{
				// Removal is done after scanning, so no collection changes while it is being
				// enumerated; each item is removed from its own Parent.
				ToolPanel tp = unusedTcs[i] as ToolPanel;
				if ( tp != null )
				{
					tp.Parent.ToolPanels.Remove( tp );
				}
			}
			// clean up xrefs to non-existant flyouts
			for ( int j = unusedFlyouts.Count - 1; j >= 0; j-- )
			{
				ToolbarFlyout tf = unusedFlyouts[j] as ToolbarFlyout;
				if ( tf != null )
				{
					tf.Parent.ToolbarItems.Remove( tf );
				}
			}

			// remove Panels with no Tool Palettes
			for ( int i = nonExistingFlyoutsPanels.Count - 1; i >= 0; i-- )
			{
				// Panels with neither an upper nor a lower tool panel are removed from their panel
				// set.
				Panel p = nonExistingFlyoutsPanels[i] as Panel;
				if ( p != null )
				{
					p.Parent.Panels.Remove( p );
				}
			}
		}

		/// <summary>
		/// Removes each submenu reference whose MenuReference does not resolve to a PopMenu in the
		/// UID table.
		/// </summary>
		private void findAndFixBrokenSubMenus()
		{
			foreach ( PopMenu pm in customizationSection.MenuGroup.PopMenus )
			{
				// Walking backwards keeps the items not yet visited at their indexes while earlier
				// removals happen.
				for ( int i = pm.PopMenuItems.Count - 1; i >= 0; i-- )
				{
					PopMenuItemBase pmi = pm.PopMenuItems[i];
					PopMenuRef pmr = pmi as PopMenuRef;
					if ( pmr != null )
					{
						PopMenu subMenu = getPopMenu( pmr.MenuReference );
						if ( subMenu == null )
							pm.PopMenuItems.Remove( pmi );
					}
				}
			}
		}

		/// <summary>
		/// Removes toolbar flyouts whose referenced toolbar no longer exists.
		/// Flyouts that reference a partial CUI which is not loaded are left alone.
		/// </summary>
		private void findAndFixBrokenToolbarFlyouts()
		{
			// Removes toolbar flyouts whose target toolbar cannot be found by alias.
			foreach ( Toolbar tb in customizationSection.MenuGroup.Toolbars )
			{
				for ( int i = tb.ToolbarItems.Count - 1; i >= 0; i-- )
				{
					ToolbarItemBase tbi = tb.ToolbarItems[i];
					ToolbarFlyout tf = tbi as ToolbarFlyout;
					if ( tf != null )
					{
						Toolbar refTb = null;
						// The flyout's group name is compared case-insensitively with this CUI's
						// group to decide where to look for the target.
						if ( tf.MenuGroup.Equals( customizationSection.MenuGroup.Name, StringComparison.InvariantCultureIgnoreCase ) )
						{
							refTb = customizationSection.MenuGroup.Toolbars.FindToolbarWithAlias( tf.ToolbarReference );
						}
						else
						{
							// The partial table is keyed by uppercased group name and compared
							// case-sensitively, so the flyout's group text has to match that case
							// for the partial to be found; otherwise the flyout is kept without
							// being checked.
							CustWrap cust = getPartialCUI( tf.MenuGroup );
							if ( cust != null )
								refTb = cust.customizationSection.MenuGroup.Toolbars.FindToolbarWithAlias( tf.ToolbarReference );

							// the partial CUI is not loaded, so the flyout can't be checked
							else
								continue;
						}

						if ( refTb == null )
							tb.ToolbarItems.Remove( tbi );
					}
				}
			}
		}

		/// <summary>
		/// Saves the target file.
		/// </summary>
		internal bool Save()
		{
			// verify the file version is correct
			if ( !_CustomizationSection.IsFileVersionCompatible )
			{
				// only throw this error when the user has explicitly chose to save to the original CUI
				if ( Util.IsEqualNoCase( _CustomizationSection.CUIFileName, _CustomizationSection.CUIOriginalFileName ) )
				{
					// An incompatible file version blocks only a save to the original file; saving
					// under another name goes ahead.
					string msg = LocalAPIResources.GetString( "MSG_UnableToSaveFileVersionIncompatible" );
					msg = string.Format( msg, Path.GetFileName( _CustomizationSection.CUIFileName ) );

					throw new FileSaveException( msg, null );
				}
			}

			// validate the file
			if ( !FileValidation() )
				return false;

			// Runs after validation, so the written file carries the updated version.
			customizationSection.UpdateFileVersion();

			// Check to make sure this is a menu package CUI File, if it is not, we need to convert
			// it to one by changing the extension
			bool saveAll = false;
			// A file that is not a package gets the package extension and has every part written.
			// A full write also happens when the original file was not a package, even if the
			// current name already has the package extension.
			string filename = _CustomizationSection.CUIFileName;
			string ext = Path.GetExtension( filename );
			if ( string.Compare( ext, EXTENSION_OPC, true ) != 0 )
			{
				filename = Path.ChangeExtension( filename, EXTENSION_OPC );
				_CustomizationSection.CUIFileName = filename;
				saveAll = true;
			}
			else if ( string.Compare( Path.GetExtension( _CustomizationSection.CUIOriginalFileName ), EXTENSION_OPC, true ) != 0 )
				saveAll = true;

			return SaveToMenuPackageFormat( saveAll );
		}

		/// <summary>
		/// Writes one section object as one package part. The serializer is shared by every part,
		/// so its root element name is set before each write. When no stream is returned, the part
		/// is skipped and its date is not updated.
		/// </summary>
		private void SaveMenuPackagePart( MenuPackage mp, CUIParser ser, string streamName, string rootName, object rootElement )
		{
			Stream stream = mp.GetPartStreamForWrite( streamName, true );

			if ( stream != null )
			{
				ser.RootElementName = rootName;
				ser.Serialize( stream, rootElement );

				mp.UpdatePartModifiedDate( streamName );
			}

			// The stream is closed when the get call returned one.
			if ( stream != null )
				stream.Close();
		}

		/// <summary>
		/// Opens the existing package for writing, or creates one. Each part is written when
		/// saveAll is set or its collection is marked modified. Images are then written and
		/// re-read. Modified flags are cleared only after everything succeeded. I/O and access
		/// errors become FileSaveException; any other exception propagates as it is, and the
		/// finally block still disposes the package.
		/// </summary>
		private bool SaveToMenuPackageFormat( bool saveAll )
		{
			MenuPackage mp = null;

			try
			{
				mp = new MenuPackage();

				if ( File.Exists( _CustomizationSection.CUIFileName ) )
					mp.OpenPackageForWrite( _CustomizationSection.CUIFileName );
				else
					mp.CreatePackage( _CustomizationSection.CUIFileName );

				if ( !mp.IsOpen )
					throw new System.UnauthorizedAccessException();

				CUIParser ser = new CUIParser( _CustomizationSection );

				// Set once, before any part is serialized.
				ser.MenuPackageSerialization = true;   // change the element name

				// Save all section (Header.cui)
				if ( saveAll || _CustomizationSection.HeaderSectionIsModified )
				{
					SaveMenuPackagePart( mp, ser, "Header.cui", CUIParser.id_CustSection,
							_CustomizationSection );
				}

				// Save Workspaces (WorkspaceRoot.cui)
				if ( saveAll || _CustomizationSection.WorkspacesAreModified )
				{
					SaveMenuPackagePart( mp, ser, "WorkspaceRoot.cui", CUIParser.id_WorkspaceRoot,
							_CustomizationSection.Workspaces );
				}

				// save macro groups
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.MacroGroups ) )
				{
					SaveMenuPackagePart( mp, ser, "MenuGroup.cui", CUIParser.id_MenuGroup,
							_CustomizationSection.MenuGroup );
				}

				// save Accelerators
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.Accelerators ) )
				{
					SaveMenuPackagePart( mp, ser, "AcceleratorRoot.cui", CUIParser.id_AcceleratorRoot,
							_CustomizationSection.MenuGroup.Accelerators );
				}

				// save Temporary Overrides
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.TemporaryOverrides ) )
				{
					SaveMenuPackagePart( mp, ser, "OverrideRoot.cui", CUIParser.id_OverrideRoot,
							_CustomizationSection.MenuGroup.TemporaryOverrides );
				}

				// save mouse buttons
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.MouseButtons ) )
				{
					SaveMenuPackagePart( mp, ser, "MouseButtonRoot.cui", CUIParser.id_MouseButtonRoot,
							_CustomizationSection.MenuGroup.MouseButtons );
				}

				// save PopMenus
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.PopMenus ) )
				{
					SaveMenuPackagePart( mp, ser, "PopMenuRoot.cui", CUIParser.id_PopMenuRoot,
							_CustomizationSection.MenuGroup.PopMenus );
				}

				// save Toolbars
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.Toolbars ) )
				{
					SaveMenuPackagePart( mp, ser, "ToolbarRoot.cui", CUIParser.id_ToolbarRoot,
							_CustomizationSection.MenuGroup.Toolbars );
				}

				// save Double Clicks
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.DoubleClickActions ) )
				{
					SaveMenuPackagePart( mp, ser, "DoubleClickRoot.cui", CUIParser.id_DoubleClickRoot,
							_CustomizationSection.MenuGroup.DoubleClickActions );
				}

				// save QuickPropertiesObjectTypes
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.QuickPropertiesObjectTypes ) )
				{
					SaveMenuPackagePart( mp, ser, "QuickPropertiesRoot.cui", CUIParser.id_QuickPropertiesRoot,
							_CustomizationSection.MenuGroup.QuickPropertiesObjectTypes );
				}

				// save RolloverTooltipObjectTypes
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.RolloverTooltipObjectTypes ) )
				{
					SaveMenuPackagePart( mp, ser, "RolloverTooltipRoot.cui", CUIParser.id_RolloverTooltipRoot,
							_CustomizationSection.MenuGroup.RolloverTooltipObjectTypes );
				}

				// save ribbon root
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.RibbonRoot ) )
				{
					SaveMenuPackagePart( mp, ser, "RibbonRoot.cui", CUIParser.id_RibbonRoot,
							_CustomizationSection.MenuGroup.RibbonRoot );
				}

				// save quickaccess toolbar root
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.QuickAccessToobars ) )
				{
					SaveMenuPackagePart( mp, ser, "QuickAccessToolbarRoot.cui", CUIParser.id_QuickAccessToolbarRoot,
							_CustomizationSection.MenuGroup.QuickAccessToolbars );
				}

				// save dashboard tool panel
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.DashboardToolPanels ) )
				{
					SaveMenuPackagePart( mp, ser, "ToolPanelRoot.cui", CUIParser.id_ToolPanelRoot,
							_CustomizationSection.MenuGroup.ToolPanels );
				}

				// save dashboard panel set
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.DashboardPanelSets ) )
				{
					SaveMenuPackagePart( mp, ser, "PanelSetRoot.cui", CUIParser.id_PanelSetRoot,
							_CustomizationSection.MenuGroup.PanelSets );
				}

				// save ScreenMenus
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.ScreenMenus ) )
				{
					SaveMenuPackagePart( mp, ser, "ScreenMenuRoot.cui", CUIParser.id_ScreenMenuRoot,
							_CustomizationSection.MenuGroup.ScreenMenus );
				}

				// save ImageMenus
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.ImageMenus ) )
				{
					SaveMenuPackagePart( mp, ser, "ImageMenuRoot.cui", CUIParser.id_ImageMenuRoot,
							_CustomizationSection.MenuGroup.ImageMenus );
				}

				// save Tablet Menus
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.TabletMenus ) )
				{
					SaveMenuPackagePart( mp, ser, "TabletMenuRoot.cui", CUIParser.id_TabletMenuRoot,
							_CustomizationSection.MenuGroup.TabletMenus );
				}

				// save digitizer buttons
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.DigitizerButtons ) )
				{
					SaveMenuPackagePart( mp, ser, "DigitizerButtonRoot.cui", CUIParser.id_DigitizerButtonRoot,
							_CustomizationSection.MenuGroup.DigitizerButtons );
				}

				// save Lisp Files
				if ( saveAll || _CustomizationSection.MenuGroup.IsModified( MenuGroup.ItemsCollection.LspFile ) )
				{
					SaveMenuPackagePart( mp, ser, "LSPFiles.cui", CUIParser.id_LSPFiles,
							_CustomizationSection.MenuGroup.LspFiles );
				}

				// need to re-seal the file, when we inserted mnr file to the package
				if ( saveAll || _CustomizationSection.MNRRebuildRequired )
				{
					// VirtualMNRRoot is not in _allPartsToLoad; here only its modified date is
					// touched.
					mp.UpdatePartModifiedDate( "VirtualMNRRoot" );
				}

				// Pending images are written before the package images are re-read, so newly added
				// images appear in PackagedImages once the save is done.
				SaveLooseImages( mp );
				GetLooseImagesFromPackage( mp );

				// Clearing mp after Dispose stops the finally block from disposing the package a
				// second time.
				mp.Dispose();
				mp = null;

				// Runs only after the package has been written and disposed, so a failed save
				// leaves the modified flags set.
				_CustomizationSection.makeClean();
			}
			catch ( IOException ioex )
			{
				string msg = LocalAPIResources.GetString( "MSG_UnableToSaveFileIOError" );
				msg = String.Format( msg, Path.GetFileName( _CustomizationSection.CUIFileName ) );

				throw new FileSaveException( msg, ioex );
			}
			catch ( UnauthorizedAccessException uaex )
			{
				// The message is chosen by whether the file exists: write-protected file versus a
				// directory where the file cannot be created.
				string msg = String.Empty;

				try
				{
					if ( File.Exists( _CustomizationSection.CUIFileName ) )
					{
						msg = LocalAPIResources.GetString( "MSG_UnableToSaveFileWriteProtected" );
						msg = String.Format( msg, Path.GetFileName( _CustomizationSection.CUIFileName ) );
					}
					else
					{
						msg = LocalAPIResources.GetString( "MSG_UnableToCreateFileDirAccess" );
						msg = String.Format( msg, _CustomizationSection.CUIFileName );
					}
				}
				finally
				{
					// Throwing inside finally means a FileSaveException always results, with an
					// empty message if choosing the message itself threw.
					throw new FileSaveException( msg, uaex );
				}
			}
			finally
			{
				if ( mp != null )
					mp.Dispose();
			}

			return true;
		}

		/// <summary>
		/// Writes the whole section as a single XML file. FileMode.Create truncates any existing
		/// file. On success, the modified flags are cleared and true is returned.
		/// </summary>
		private bool SaveToCuiFormat()
		{
			bool ret = false;
			try
			{
				// make sure the file is writeable
				FileStream fileStream = new FileStream(_CustomizationSection.CUIFileName,
						System.IO.FileMode.Create,
						System.IO.FileAccess.Write,
						System.IO.FileShare.Read);

				XmlSerializer custSerializer = new CUIParser( customizationSection );

				custSerializer.Serialize( fileStream, customizationSection );
				fileStream.Close();

				customizationSection.makeClean();

				ret = true;
			}
			catch ( IOException ioex )
			{
				string msg = LocalAPIResources.GetString( "MSG_UnableToSaveFileIOError" );
				msg = String.Format( msg, Path.GetFileName( _CustomizationSection.CUIFileName ) );

				throw new FileSaveException( msg, ioex );
			}
			catch ( UnauthorizedAccessException uaex )
			{
				string msg = String.Empty;

				try
				{
					if ( File.Exists( _CustomizationSection.CUIFileName ) )
					{
						msg = LocalAPIResources.GetString( "MSG_UnableToSaveFileWriteProtected" );
						msg = String.Format( msg, Path.GetFileName( _CustomizationSection.CUIFileName ) );
					}
					else
					{
						msg = LocalAPIResources.GetString( "MSG_UnableToCreateFileDirAccess" );
						msg = String.Format( msg, _CustomizationSection.CUIFileName );
					}
				}
				finally
				{
					throw new FileSaveException( msg, uaex );
				}
			}

			return ret;
		}

		/// <summary>
		/// Forces the package extension onto any other name, so a name ending in .txt is saved
		/// under the same base name with the package extension. Every part is marked modified so
		/// the whole package is written, and then Save performs validation and the version check.
		/// </summary>
		internal bool SaveAs( string filename )
		{
			string ext = Path.GetExtension( filename );
			if ( string.Compare( ext, EXTENSION_OPC, true ) != 0 )
			{
				filename = Path.ChangeExtension( filename, EXTENSION_OPC );
			}

			_CustomizationSection.CUIFileName = filename;
			_CustomizationSection.MarkAllPartsModified();

			return Save();
		}

		/// <summary>
		/// add a part cui to this main cui
		/// </summary>
		/// <param name="cui"></param>
		internal void		addPartialCustWrapToHashtable( CustWrap cui )
		{
			// Sets the partial's back-link and stores it under its uppercased group name. A
			// partial with the same group name replaces the earlier entry.
			if ( cui == null )
				return;

			cui.ParentCUI = this;
			mPartialCUIs[cui.getMenuGroupName()] = cui;
		}

		/// <summary>
		/// remove a part cui from member Hashtable
		/// </summary>
		/// <param name="cui"></param>
		internal void		removePartialCustWrapFromHashtable( CustWrap cui )
		{
			if ( cui == null )
				return;

			// The back-link is cleared only when the group name was found in the table.
			if ( mPartialCUIs.Contains( cui.getMenuGroupName() ) )
			{
				mPartialCUIs.Remove( cui.getMenuGroupName() );
				cui.ParentCUI = null;
			}
		}

		/// <summary>
		///     Finds and returns a loaded partial menu instance
		/// </summary>
		/// <param name="cuifile">
		///     Path to the partial menu file
		/// </param>
		/// <returns>
		///     An object that implements the CustWrap interface;
		///     null if not found
		/// </returns>
		internal CustWrap	findPartialCUI( string cuifile )
		{
			// Matches on file name only, ignoring directory and case: dir1\menu.ext and
			// dir2\MENU.EXT are treated as the same partial. Returns the first match in hashtable
			// order.
			if ( String.IsNullOrEmpty( cuifile ) )
				return null;

			foreach ( System.Collections.DictionaryEntry entry in mPartialCUIs )
			{
				CustWrap co = entry.Value as CustWrap;
				if ( co != null && Util.IsEqualNoCase( Path.GetFileName( co.customizationSection.CUIFileName ),
						Path.GetFileName( cuifile ) ) )
				{
					return co;
				}
			}

			return null;
		}

		/// <summary>
		/// get a part file for a give parts menu groupname
		/// </summary>
		/// <param name="menuGroup">the KEY - TRIMMED!</param>
		/// <returns></returns>
		public CustWrap	getPartialCUI( string menuGroup )
		{
			if ( menuGroup == null )
				return null;

			// The key has to be in uppercase to match what addPartialCustWrapToHashtable stored,
			// because the table compares keys case-sensitively.
			if ( mPartialCUIs.ContainsKey( menuGroup ) )
				return mPartialCUIs[menuGroup] as CustWrap;

			return null;
		}

		/// <summary>
		/// Returns the live value collection of the table; changing the table while enumerating it
		/// makes the enumerator throw.
		/// </summary>
		public System.Collections.ICollection	getPartialCUIs()
		{
			return mPartialCUIs.Values;
		}

		public Hashtable	PartialCUIs
		{
			[System.Diagnostics.DebuggerStepThrough]
			get
			{
				return mPartialCUIs;
			}
		}

		public CustWrap ParentCUI
		{
			get { return mParentCUI; }
			set { mParentCUI = value; }
		}

		public Hashtable PackagedImages
		{
			get { return m_packagedImages; }
		}

		/// <summary>
		/// Rebuilds PackagedImages from every part of type Image, reading each image and closing
		/// its stream. Nothing happens when the package is null or not open, and the existing table
		/// is left untouched in that case.
		/// </summary>
		private void GetLooseImagesFromPackage( MenuPackage mp )
		{
			if ( mp == null || !mp.IsOpen )
				return;

			m_packagedImages.Clear();
			StringCollection images = mp.GetPartListByType( "Image" );
			if ( images != null && images.Count > 0 )
			{
				foreach ( string imageName in images )
				{
					if ( mp.HasPart( imageName ) )
					{
						Stream imgStream = mp.GetPartStreamForRead( imageName );
						if ( imgStream != null )
						{
							MenuPackage.ImageInfo info = new MenuPackage.ImageInfo( imageName, imgStream );
							// Keyed by the name ImageInfo reports, with a case-insensitive
							// comparer, so two parts differing only in case end up as one entry.
							m_packagedImages[info.Name] = info;
							imgStream.Close();
						}
					}
				}
			}
		}


		public Hashtable LooseImageCache
		{
			get { return mLooseImageCache; }
		}

		/// <summary>
		/// Returns the image reference to store, and queues images to be copied into the package.
		/// Resolution order is: stock name, host image cache, existing file, host search path, the
		/// CUI's directory, another CUI's packaged images. Queued images return their bare file
		/// name, which becomes the part name. For example, icons\line.bmp found beside the CUI is
		/// queued with its full path and returns line.bmp.
		/// </summary>
		internal string addLooseImage( string imgSrcPathName, CustomizationSection resolver )
		{
			if ( String.IsNullOrEmpty( imgSrcPathName ) )
				return null;

			// if no '.', it's a stock image name, the only case when a attr could be just a name
			// with no '.'
			if ( imgSrcPathName.IndexOf( '.' ) <= 0 )
				return imgSrcPathName;

			string pathName = imgSrcPathName;
			string name = Path.GetFileName( imgSrcPathName );
			// A bitmap from the host cache is queued as an in-memory image instead of a path.
			Bitmap bitmap = CustomizationSection.HostServices.GetCachedImage( imgSrcPathName, true );
			if ( bitmap != null )
			{
				mLooseImageCache[name] = new CachedImage( name, bitmap, CachedImage.ActionType.Add );
				return name;
			}

			if ( File.Exists( imgSrcPathName ) )
			{
				FileInfo fi = new FileInfo( imgSrcPathName );
				pathName = fi.FullName;
			}
			else if ( Path.IsPathRooted( imgSrcPathName ) == false )
			{
				// A relative path is searched for by the host first, then next to the current CUI
				// file.
				pathName = CustomizationSection.HostServices.FindFile( imgSrcPathName );
				if ( String.IsNullOrEmpty( pathName ) )
				{
					// try current CUI paths
					string imageFilePath = Path.Combine( Path.GetDirectoryName( _CustomizationSection.CUIFileName ), imgSrcPathName );
					if ( File.Exists( imageFilePath ) )
						pathName = imageFilePath;
				}
				if ( String.IsNullOrEmpty( pathName ) )
				{
					// if this is the CUI being created, for now just add the image
					// to be added later upon saving.
					if ( resolver != null && resolver != _CustomizationSection )
					{
						// try packaged image
						if ( resolver.GetCUI().PackagedImages.Contains( name ) )
						{
							// When a different section is resolving, an image it already holds in
							// its package is copied from there as a bitmap.
							mLooseImageCache[name] = new CachedImage( name,
									((MenuPackage.ImageInfo) resolver.GetCUI().PackagedImages[name]).Bitmap,
									CachedImage.ActionType.Add );
							return name;
						}
						else
						{
							// return the original path
							return imgSrcPathName;
						}
					}
					else
					{
						// return the original path
						return imgSrcPathName;
					}
				}
			}
			else
			{
				// this is fully qualified, but we can't access it, so either
				// it has been removed, or it's on a different machine.
				return imgSrcPathName;
			}


			// Reached for an existing file and for a relative path found by the host or beside the
			// CUI; the part is filled from the full path at save time.
			mLooseImageCache[name] = new CachedImage( name, pathName, CachedImage.ActionType.Add );
			return name;
		}

		/// <summary>
		/// Applies every queued change to the open package and then empties the queue. That
		/// includes entries whose part already existed, which are dropped without being written.
		/// </summary>
		private void SaveLooseImages( MenuPackage mp )
		{
			foreach ( CachedImage image in mLooseImageCache.Values )
			{
				string name = image.Name;
				if ( image.Action == CachedImage.ActionType.Add )
				{
					// An existing part with the same name is kept as it is and not overwritten.
					if ( !mp.HasPart( name ) )
					{
						Stream stream = null;
						try
						{
							stream = mp.GetPartStreamForWrite( name, true );

							if ( stream != null )
							{
								// A file path wins over a bitmap: the file's bytes are copied
								// unchanged.
								if ( !String.IsNullOrEmpty( image.PathName ) )
								{
									byte[] data = File.ReadAllBytes( image.PathName );
									stream.Write( data, 0, data.GetLength( 0 ) );
								}
								else if ( image.Bitmap != null )
								{
									// A copy is saved and disposed, so the cached bitmap itself is
									// not disposed here.
									Bitmap bmp = new Bitmap( image.Bitmap );
									bmp.Save( stream, ImageFormat.Bmp );
									bmp.Dispose();
								}

								stream.Close();
								stream = null;
							}
						}
						finally
						{
							// Reached with a stream still set only when writing threw, so the
							// stream is released before the exception moves on.
							if ( stream != null )
								stream.Dispose();
						}
					}
				}
				else
				{
					if ( mp.HasPart( name ) )
					{
						mp.DeletePart( name );
					}
				}
			}

			mLooseImageCache.Clear();
		}

		public ArrayList getListRefMacro( string macUID )
		{
			return (ArrayList) m_macroRefTable[macUID];
		}

		/// <summary>
		/// A null element throws. A null or blank UID is ignored. An empty list is left in the
		/// table after its last element is removed.
		/// </summary>
		public void RemoveMacroRef( string macUI, ElementBase o )
		{
			if ( o == null )
				throw new ArgumentNullException();

			if ( macUI == null )
				return;

			if ( macUI != null && macUI.Trim().Length != 0 ) // not reference macro
			{
				ArrayList list = m_macroRefTable[macUI] as ArrayList;

				if ( list != null )
				{
					list.Remove( o );
				}
			}
		}

		public void AddMacroRef( string uid, ElementBase o )
		{
			// This is used to find stale macro definitions from the macro group
			ArrayList refList = (ArrayList) m_macroRefTable[uid];
			// The first reference to a UID creates its list. There is no duplicate check, so
			// adding the same element twice lists it twice, and a null UID throws from the
			// Hashtable indexer.
			if ( refList == null )
			{
				refList = new ArrayList();
				m_macroRefTable.Add( uid, refList );
			}

			refList.Add( o );
		}

		/// <summary>
		/// Moves an element's reference from the old UID to the new one; a null on either side
		/// skips that half.
		/// </summary>
		public void UpdateMacroRef( string oldMacUID, string newMacUI, ElementBase o )
		{
			if ( o == null )
				throw new ArgumentNullException();

			if ( oldMacUID != null )
			{
				RemoveMacroRef( oldMacUID, o );
			}

			if ( newMacUI != null )
			{
				AddMacroRef( newMacUI, o );
			}
		}

		/// <summary>
		/// Uppercased menu group name. It serves as the partial-table key and as the group name
		/// stored on workspace toolbar and pop menu entries.
		/// </summary>
		private string getMenuGroupName()
		{
			return customizationSection.MenuGroup.Name.ToUpper();
		}

		/// <summary>
		/// All of these lookups go through the section's UID table. A null UID returns null without
		/// indexing the table, and the typed variants return null when the element is of another
		/// type.
		/// </summary>
		public object getMenuObj( string uid )
		{
			if ( uid != null )
				return _CustomizationSection.UIDTable[uid];
			else
				return null;
		}

		public MenuMacro getMenuMacro( string uid )
		{
			if ( uid != null )
				return _CustomizationSection.UIDTable[uid] as MenuMacro;
			else
				return null;
		}

		public PopMenu getPopMenu( string uid )
		{
			if ( uid != null )
				return _CustomizationSection.UIDTable[uid] as PopMenu;
			else
				return null;
		}

		public PopMenuItemBase getPopMenuItemBase( string uid )
		{
			if ( uid != null )
				return _CustomizationSection.UIDTable[uid] as PopMenuItemBase;
			else
				return null;
		}

		public Toolbar getToolbar( string uid )
		{
			if ( uid != null )
				return _CustomizationSection.UIDTable[uid] as Toolbar;
			else
				return null;
		}

		public QuickAccessToolbar getQuickAccessToolbar( string uid )
		{
			if ( uid != null )
				return _CustomizationSection.UIDTable[uid] as QuickAccessToolbar;
			else
				return null;
		}

		public ToolbarButton getToolbarButton( string uid )
		{
			if ( uid != null )
				return _CustomizationSection.UIDTable[uid] as ToolbarButton;
			else
				return null;
		}

		public ToolbarFlyout getToolbarFlyout( string uid )
		{
			if ( uid != null )
				return _CustomizationSection.UIDTable[uid] as ToolbarFlyout;
			else
				return null;
		}

		public Macro getMacroForToolbarButton( ToolbarButton toolbarButton )
		{
			// Assumes the button's MacroID resolves to a macro; a missing macro makes the .macro
			// access throw.
			if ( toolbarButton.IsSeparator == false )
				return getMenuMacro( toolbarButton.MacroID ).macro;
			else
				return null; // don't think it 'll happen
		}

		public Panel getPanel( string uid )
		{
			if ( uid != null )
				return _CustomizationSection.UIDTable[uid] as Panel;
			else
				return null;
		}

		/// <summary>
		/// Creates the macro group named after the uppercased menu group, then the default button
		/// layout. That is four AUX groups with seven items each, 28 items in all; four BUTTONS
		/// groups with one item each; and four tablet menus of 3 by 3 holding nine blank lines
		/// each. The modified flags are cleared at the end, so these defaults alone do not mark
		/// parts for saving.
		/// </summary>
		public void EnsureMenuHasDefaults()
		{
			// Creates Macros
			CreateMacroGroup( getMenuGroupName() );

			// Buttons
			MenuGroup custMenu = customizationSection.MenuGroup;
			// Alias names are formatted from the loop index plus one: ALTERNATE AUX1 through
			// ALTERNATE AUX4.
			string ss = "ALTERNATE AUX{0}";
			for ( int i = 0; i < 4; i++ )
			{
				StringCollection aliasList = new StringCollection();
				aliasList.Add( String.Format( ss, i + 1 ) );
				ButtonGroup g5 = new ButtonGroup( custMenu, aliasList, BUTTONPREFIX.AUX );
				for ( int k = 0; k < 7; k++ )
				{
					new ButtonItem( g5 );
				}
			}

			// Buttons
			ss = "ALTERNATE BUTTONS{0}";
			for ( int i = 0; i < 4; i++ )
			{
				StringCollection aliasList = new StringCollection();
				aliasList.Add( String.Format( ss, i + 1 ) );
				ButtonGroup g5 = new ButtonGroup( custMenu, aliasList, BUTTONPREFIX.BUTTONS );
				new ButtonItem( g5 );
			}

			// Create 4 Alternate Tablet Menus with the proper # of rows and columns
			for ( int i = 1; i < 5; i++ )
			{
				StringCollection aliasList = new StringCollection();
				// The index appears in the alias only where the resource text has a {0}
				// placeholder.
				aliasList.Add( String.Format( "Alternate " + LocalAPIResources.GetString( "TV_TabletMenu" ), i ) );
				TabletMenu tablet = new TabletMenu( custMenu, aliasList );
				tablet.Rows = 3;
				tablet.Columns = 3;

				// Add 9 blank lines
				for ( int j = 0; j < 9; j++ )
					tablet.AddBlankLine();
			}

			// get rid of the setdirty flags
			customizationSection.makeClean();
		}

		// WORKSPACES

		public bool startWorkspaceConfigRoot()
		{
			// Clears the configurations so UpdateWorkspaceConfig calls can rebuild them from
			// scratch.
			customizationSection.HeaderSection.Workspaces.WorkspaceConfigurations.WorkspaceConfigs.Clear();
			return true;
		}

		public bool UpdateWorkspaceConfig( string name, bool display, bool myWSFlag )
		{
			// The new config is also the comparer for BinarySearch. A hit updates the existing
			// entry's flags. A miss appends the new config at the end, so search results are only
			// meaningful while the list stays ordered under that comparer.
			WorkspaceConfig ws = new WorkspaceConfig( customizationSection.HeaderSection, name, display, myWSFlag );

			// update the flags of an existing one or add a new one
			int ix = -1;

			ix = customizationSection.HeaderSection.Workspaces.WorkspaceConfigurations.WorkspaceConfigs.BinarySearch( ws,
					ws );
			if ( ix >= 0 )  // existing one
			{
				ws = customizationSection.HeaderSection.Workspaces.WorkspaceConfigurations.WorkspaceConfigs[ix] as WorkspaceConfig;
				ws.Display = display;
				ws.myWorkspace = myWSFlag;
			}
			else
			{
				customizationSection.HeaderSection.Workspaces.WorkspaceConfigurations.WorkspaceConfigs.Add( ws );
			}

			customizationSection.SetWorkspacesAreModified();

			return true;
		}

		public void deleteWorkspaceConfig( string name )
		{
			// A probe with the given name; the flag values play no part in finding the entry.
			WorkspaceConfig ws = new WorkspaceConfig( customizationSection.HeaderSection, name, false, false );

			int ix = -1;
			ix = customizationSection.HeaderSection.Workspaces.WorkspaceConfigurations.WorkspaceConfigs.BinarySearch( ws,
					ws );
			if ( ix >= 0 )
			{
				customizationSection.HeaderSection.Workspaces.WorkspaceConfigurations.WorkspaceConfigs.RemoveAt( ix );
				customizationSection.SetWorkspacesAreModified();
			}
		}

		public void renameWorkspaceConfig( string oldName, string newName )
		{
			// Checks the new name first: if a config already has it, nothing changes. The same
			// probe is then renamed to the old name to find the entry to rename.
			WorkspaceConfig ws = new WorkspaceConfig( customizationSection.HeaderSection, newName, false, false );

			int ix = -1;
			ix = customizationSection.HeaderSection.Workspaces.WorkspaceConfigurations.WorkspaceConfigs.BinarySearch( ws,
					ws );
			if ( ix >= 0 )
			{
				// existing one, we cannot rename to an existing name
				return;
			}

			// not existing one
			ws.Name = oldName;

			ix = customizationSection.HeaderSection.Workspaces.WorkspaceConfigurations.WorkspaceConfigs.BinarySearch( ws,
					ws );
			if ( ix >= 0 )
			{
				ws = customizationSection.HeaderSection.Workspaces.WorkspaceConfigurations.WorkspaceConfigs[ix] as WorkspaceConfig;
				ws.Name = newName;
				customizationSection.SetWorkspacesAreModified();
			}
		}

		/// <summary>
		/// Finds the workspace by name case-insensitively, then by IndexOfWorkspaceName, and
		/// otherwise creates one with the given UID. A null string argument leaves that setting
		/// unchanged, while script is always assigned, so null clears it. The workspace becomes
		/// currWorkspace for the element updates that follow.
		/// </summary>
		public Workspace UpdateWorkspace( string Name, string UID, string scrollBars, string screenMenus,
				string layoutModelTabs, string startOn, string statusBar, string navigationBar, string menuBar, string script )
		{
			Workspace ws = null;
			bool append = false;

			ws = getWorkspace( Name );
			if ( ws == null )
			{
				int ix = -1;
				ix = customizationSection.HeaderSection.Workspaces.IndexOfWorkspaceName( Name );
				if ( ix >= 0 )
				{
					ws = customizationSection.HeaderSection.Workspaces[ix];
					ws.Name = Name;

					append = true;
				}
				else
				{
					// add a new one
					ws = new Workspace( customizationSection );
					ws.Name = Name;
					ws.ElementID = UID;
				}
			}
			else
				append = true;

			if ( ws == null )
				return null;

			ws.Name = Name;

			// Setting text is parsed with invariant-culture type converters; text that does not
			// parse throws from the converter.
			TypeConverter	cvtrOOI = TypeDescriptor.GetConverter( typeof( OnOffIgnoreToggle ) );
			TypeConverter	cvtrMLI = TypeDescriptor.GetConverter( typeof( ModelLayoutIgnoreToggle ) );
			TypeConverter	cvtrASB = TypeDescriptor.GetConverter( typeof( ApplicationAndDrawingStatusBarsToggle ) );
			TypeConverter	cvtrMB = TypeDescriptor.GetConverter( typeof( MenuBarToggle ) );

			if ( screenMenus != null )
				ws.ScreenMenus = (OnOffIgnoreToggle) cvtrOOI.ConvertFromInvariantString( screenMenus );

			if ( scrollBars != null )
				ws.ScrollBars = (OnOffIgnoreToggle) cvtrOOI.ConvertFromInvariantString( scrollBars );

			if ( layoutModelTabs != null )
				ws.LayoutModelTabs = (OnOffIgnoreToggle) cvtrOOI.ConvertFromInvariantString( layoutModelTabs );

			if ( startOn != null )
				ws.StartOn = (ModelLayoutIgnoreToggle) cvtrMLI.ConvertFromInvariantString( startOn );

			if ( statusBar != null )
				ws.StatusBar = (ApplicationAndDrawingStatusBarsToggle) cvtrASB.ConvertFromInvariantString( statusBar );

			if ( navigationBar != null )
				ws.NavigationBar = (OnOffIgnoreToggle) cvtrOOI.ConvertFromInvariantString( navigationBar );

			if ( menuBar != null )
				ws.MenuBar = (MenuBarToggle) cvtrMB.ConvertFromInvariantString( menuBar );

			ws.Script = script;

			// For an existing workspace, dockable windows, pop menus and toolbars are emptied, so
			// the following UpdateESW, UpdateWSPop and UpdateWSToolbar calls rebuild them.
			if ( append )
			{
				ws.DockableWindows.Clear();
				ws.WorkspacePopMenus.Clear();
				ws.WorkspaceToolbars.Clear();
			}

			currWorkspace = ws;

			ws.SetIsModified();

			return ws;
		}

		/// <summary>
		/// Returns false when no UpdateWorkspace call came first. Otherwise it saves the whole file
		/// through Save, whose exceptions propagate, and then clears the current workspace.
		/// </summary>
		public bool UpdateWorkspaceComplete()
		{
			if ( currWorkspace == null )
				return false;

			Save();

			currWorkspace = null;

			return true;
		}

		/// <summary>
		/// Case-insensitive name match returning the first workspace found; null when the header or
		/// its workspaces are missing.
		/// </summary>
		public Workspace getWorkspace( string wsName )
		{
			if ( customizationSection.HeaderSection == null
					|| customizationSection.HeaderSection.Workspaces == null )
				return null;

			foreach ( Workspace ws in customizationSection.HeaderSection.Workspaces )
			{
				if ( string.Compare( ws.Name, wsName, true ) == 0 )
				{
					return ws;
				}
			}

			return null;
		}

		public void deleteWorkspace( string wsName )
		{
			Workspace ws = getWorkspace( wsName );

			if ( ws == null )
				return;

			customizationSection.HeaderSection.Workspaces.Remove( ws );

			// The config entry is removed under the same name as the workspace.
			deleteWorkspaceConfig( wsName );

			customizationSection.SetWorkspacesAreModified();
		}

		public void renameWorkspace( string wsName, string newName )
		{
			Workspace ws = getWorkspace( wsName );

			if ( ws == null )
				return;

			ws.Name = newName;
			// The config rename is skipped when a config with the new name already exists, while
			// the workspace keeps its new name.
			renameWorkspaceConfig( wsName, newName );

			// mark it as modified
			ws.SetIsModified();
		}

		public WorkspaceDockableWindow UpdateESW( string Name, string UID, int display, string dockFloat, string allowDock,
				string autoHide, string useTransparency, int transparencyAmount, string orientation, int float_x, int float_y, int float_dx,
				int float_dy, int dock_x, int dock_y, int dock_dx, int dock_dy, string defaultGroup, string className, string commandName,
				int commandPosition )
		{
			// Needs a current workspace and at least one of className or UID. The window is found
			// by UID in the UID table, then by class name in the current workspace, and otherwise
			// created.
			if ( currWorkspace == null || (className == null && UID == null) )
				return null;

			WorkspaceDockableWindow esw = null;
			if ( UID != null )
			{
				esw = _CustomizationSection.UIDTable[UID] as WorkspaceDockableWindow;
			}

			if ( esw == null )
			{
				int ix = -1;
				ix = currWorkspace.DockableWindows.IndexOfClassName( className );
				if ( ix >= 0 )
				{
					esw = currWorkspace.DockableWindows[ix];
				}
				else
				{
					// add a new one
					esw = new WorkspaceDockableWindow( currWorkspace, className );
					esw.ElementID = UID;
				}
			}

			if ( esw == null )
				return null;

			esw.Name = Name;

			// The integer is cast straight to the toggle enum.
			esw.Display = (YesNoIgnoreToggle) display;

			// The converters come from the types of the window's current property values; a null
			// string leaves that property unchanged.
			TypeConverter	cvtrDFI = TypeDescriptor.GetConverter( esw.DockFloat );
			TypeConverter	cvtrYNI = TypeDescriptor.GetConverter( esw.AllowDock );
			TypeConverter	cvtrOOI = TypeDescriptor.GetConverter( esw.AutoHide );

			if ( dockFloat != null )
				esw.DockFloat = (DockedFloatingIgnoreToggle) cvtrDFI.ConvertFromInvariantString( dockFloat );

			if ( allowDock != null )
				esw.AllowDock = (YesNoIgnoreToggle) cvtrYNI.ConvertFromInvariantString( allowDock );

			if ( autoHide != null )
				esw.AutoHide = (OnOffIgnoreToggle) cvtrOOI.ConvertFromInvariantString( autoHide );

			if ( useTransparency != null )
				esw.UseTransparency = (YesNoIgnoreToggle) cvtrYNI.ConvertFromInvariantString( useTransparency );

			// Orientation is converted with no null check, unlike the other string settings.
			esw.Orientation = (DockableWindowOrient) TypeDescriptor.GetConverter( esw.Orientation ).ConvertFromInvariantString( orientation );

			esw.XCoordinate = float_x;
			esw.YCoordinate = float_y;

			esw.Width = float_dx;
			esw.Height = float_dy;

			// The dock_x and dock_y values go to DockColumn and DockRow, while the float_ values
			// set the floating position and size.
			esw.DockColumn = dock_x;
			esw.DockRow = dock_y;

			esw.DockWidth = dock_dx;
			esw.DockHeight = dock_dy;

			esw.DefaultGroup = defaultGroup;
			esw.ClassName = className;
			esw.CommandName = commandName;
			esw.CommandPosition = commandPosition;

			return esw;
		}


		public void AddWSTabToAllWorkspaces( RibbonTabSource tabSource, CustWrap cui )
		{
			if ( customizationSection.HeaderSection == null
					|| customizationSection.HeaderSection.Workspaces == null )
				return;

			// create Ws references for ribbon tab
			foreach ( Workspace ws in customizationSection.HeaderSection.Workspaces )
			{
				// Only workspaces that already have ribbon tabs get the new tab.
				if ( ws.WorkspaceRibbonRoot.WorkspaceTabs.Count != 0 )
				{
					// means this is not the default workspace, add this tab to it
					CreateWSTab( ws, tabSource, cui.getMenuGroupName(), null );
				}
			}
		}

		public WorkspacePopMenu CreateWSPop( Workspace ws, PopMenu pop, string frmMenugrp )
		{
			// Returns null when the workspace already has an entry for the same pop menu ID and
			// group, so callers can tell whether anything was created.
			WorkspacePopMenu wsPop = ws.WorkspacePopMenus.FindWorkspacePopMenu( pop.ElementID, frmMenugrp );

			if ( wsPop != null )
				return null;  // already contained

			wsPop = new WorkspacePopMenu( ws, pop );
			wsPop.MenuGroup = frmMenugrp;
			// Display 1 marks the new entry as shown.
			wsPop.Display = 1;

			ws.SetIsModified();

			return wsPop;
		}

		public void AddWSPopToAllWorkspaces( PopMenu pop, CustWrap cui )
		{
			if ( customizationSection.HeaderSection == null
					|| customizationSection.HeaderSection.Workspaces == null )
				return;

			foreach ( Workspace ws in customizationSection.HeaderSection.Workspaces )
			{
				CreateWSPop( ws, pop, cui.getMenuGroupName() );
			}
		}

		public void RemoveWSPopFromAllWorkspaces( PopMenu pop, CustWrap cui )
		{
			if ( customizationSection.HeaderSection == null
					|| customizationSection.HeaderSection.Workspaces == null )
				return;

			foreach ( Workspace ws in customizationSection.HeaderSection.Workspaces )
			{
				WorkspacePopMenu wsPop = FindWSPop( ws, pop, cui.getMenuGroupName() );
				if ( wsPop != null )
				{
					ws.WorkspacePopMenus.Remove( wsPop );
					ws.SetIsModified();
				}
			}
		}

		public WorkspacePopMenu FindWSPop( Workspace ws, PopMenu popmenu, string menuGroup )
		{
			if ( ws == null || popmenu == null )
				throw new ArgumentNullException();

			foreach ( WorkspacePopMenu wsPop in ws.WorkspacePopMenus )
			{
				// Both IDs and the group are compared with ==, so the comparison is
				// case-sensitive. Null arguments throw ArgumentNullException.
				if ( wsPop.PopMenuID == popmenu.ElementID
						&& wsPop.MenuGroup == menuGroup )
					return wsPop;
			}

			return null;
		}

		public WSRibbonTabSourceReference FindWSTab( Workspace ws, RibbonTabSource tab, string menuGroup )
		{
			if ( ws == null || tab == null )
				throw new ArgumentNullException();

			return ws.WorkspaceRibbonRoot.FindTabReference( menuGroup, tab.ElementID );
		}

		/// <summary>
		/// Returns null when the tab is already referenced. The new reference goes before
		/// insertBefore, or at the end when insertBefore is null or not in the list (IndexOf gives
		/// -1). For a tab from another section, panel IDs are qualified with frmMenugrp through
		/// RibbonUtil.FormatId.
		/// </summary>
		public WSRibbonTabSourceReference CreateWSTab( Workspace ws, RibbonTabSource tab, string frmMenugrp, WSRibbonTabSourceReference insertBefore )
		{
			// check whether it's already in
			WSRibbonTabSourceReference wsTab = ws.WorkspaceRibbonRoot.FindTabReference( frmMenugrp, tab.ElementID );
			if ( wsTab != null )
				return null;  // already contained

			int insertIx = -1;
			if ( insertBefore != null )
			{
				insertIx = ws.WorkspaceRibbonRoot.WorkspaceTabs.IndexOf( insertBefore );
			}
			wsTab = WSRibbonTabSourceReference.Create( tab );
			wsTab.Parent = ws.WorkspaceRibbonRoot;

			// update panel ids
			if ( tab.CustomizationSection != ws.CustomizationSection )
			{
				foreach ( WSRibbonPanelSourceReference wsPanel in wsTab.Panels )
				{
					wsPanel.PanelId = RibbonUtil.FormatId( frmMenugrp, wsPanel.PanelId );
				}
			}

			if ( insertIx == -1 )
				ws.WorkspaceRibbonRoot.WorkspaceTabs.Add( wsTab );
			else
				ws.WorkspaceRibbonRoot.WorkspaceTabs.Insert( insertIx, wsTab );

			ws.WorkspaceRibbonRoot.SetIsModified();

			return wsTab;
		}

		/// <summary>
		/// Merging is only across CUIs. Each workspace tab whose source tab in this CUI shares an
		/// alias with the incoming tab gets a qualified reference to every panel of the incoming
		/// tab. The result lists the workspace tab once per panel added: three panels merged into
		/// one tab give three entries, all that tab.
		/// </summary>
		internal ICollection MergeWSTab( Workspace ws, RibbonTabSource tabSrcToMerge )
		{
			// can't be NULL
			if ( ws == null || tabSrcToMerge == null )
				return null;

			// we can't merge items within the same CUI
			if ( ws.CustomizationSection == tabSrcToMerge.CustomizationSection )
				return null;

			// Panel IDs are qualified with the owning CUI's group name, so they resolve in the
			// partial rather than here.
			string tabSrcToMergeOwnerMenuGroup = tabSrcToMerge.CustomizationSection.MenuGroup.Name;

			ArrayList mergedOrAdded = new ArrayList();
			foreach ( WSRibbonTabSourceReference wsTab in ws.WorkspaceRibbonRoot.WorkspaceTabs )
			{
				RibbonTabSource ribTab = customizationSection.MenuGroup.RibbonRoot.FindTab( wsTab.TabId );
				if ( ribTab != null )
				{
					foreach ( string ribTabAlias in tabSrcToMerge.Aliases )
					{
						if ( ribTab.Aliases.Contains( ribTabAlias ) )  // found matched tab to merge with
						{
							// construct ws tab panels and insert them
							foreach ( RibbonPanelSourceReference tabSrcPanelRef in tabSrcToMerge.Items )
							{
								WSRibbonPanelSourceReference wsPanel = WSRibbonPanelSourceReference.Create( tabSrcPanelRef );
								if ( wsPanel != null )
								{
									wsPanel.PanelId = RibbonUtil.FormatId( tabSrcToMergeOwnerMenuGroup, tabSrcPanelRef.PanelId );
									wsPanel.Parent = wsTab;
									wsTab.Panels.Add( wsPanel );
									mergedOrAdded.Add( wsTab );
								}
							}  // foreach (RibbonPanelSourceReference tabSrcPanelRef in tabSrcToMerge.Items)

							// After the first shared alias, the remaining aliases are not checked,
							// so each matching tab receives the panels only once.
							break;
						}  // if (ribTab.Aliases.Contains(ribTabAlias))
					}  // foreach (string ribTabAlias in tabSrcToMerge.Aliases)
				}  // if (ribTab != null)
			}  // foreach (WSRibbonTabSourceReference wsTab in ws.WorkspaceRibbonRoot.WorkspaceTabs)

			// The ribbon root is marked modified only when at least one panel was added.
			if ( mergedOrAdded.Count > 0 )
				ws.WorkspaceRibbonRoot.SetIsModified();

			return mergedOrAdded;
		}  // MergeWSTab()

		/// <summary>
		/// Returns an empty list when the tab is already referenced. A tab from this CUI is always
		/// added. A tab from another CUI is handled by its WorkspaceBehavior: add, merge and add if
		/// nothing merged, or merge only; any other behavior value adds nothing.
		/// </summary>
		public ICollection MergeOrAddTabToWorkspace( Workspace ws, RibbonTabSource tabSrcToAddOrMerge )
		{
			// can't be NULL
			if ( ws == null )
				return null;
			if ( tabSrcToAddOrMerge == null )
				return null;

			// check whether the ws already conatined this tab (matching by id)
			ArrayList mergedOrAdded = new ArrayList();
			bool bToBeMerged = (tabSrcToAddOrMerge.CustomizationSection != customizationSection);
			MenuGroup tabSrcToAddOrMergeMenuGroup = tabSrcToAddOrMerge.CustomizationSection.MenuGroup;
			// check whether it's already in
			WSRibbonTabSourceReference wsTab = FindWSTab( ws, tabSrcToAddOrMerge, tabSrcToAddOrMergeMenuGroup.Name );

			if ( wsTab == null )
			{
				// the tab is not in, let's add it / merge it in based on the tab behavior
				if ( !bToBeMerged )
				{
					// this tab is from current cui, let's just at it (because there is no other tab)
					wsTab = CreateWSTab( ws, tabSrcToAddOrMerge, tabSrcToAddOrMergeMenuGroup.Name, null );
					mergedOrAdded.Add( wsTab );
				}
				else
				{
					// according to the tab workspace behavior
					switch ( tabSrcToAddOrMerge.WorkspaceBehavior )
					{
						case TabWorkspaceBehavior.AddTabOnly:
							wsTab = CreateWSTab( ws, tabSrcToAddOrMerge, tabSrcToAddOrMergeMenuGroup.Name, null );
							mergedOrAdded.Add( wsTab );
							break;
						case TabWorkspaceBehavior.MergeOrAddTab:
							ICollection mergedTabs = MergeWSTab( ws, tabSrcToAddOrMerge );
							if ( mergedTabs != null && mergedTabs.Count > 0 )
							{
								// add them to the added list
								foreach ( object mergedItem in mergedTabs )
									mergedOrAdded.Add( mergedItem );
							}
							else
							{
								wsTab = CreateWSTab( ws, tabSrcToAddOrMerge, tabSrcToAddOrMergeMenuGroup.Name, null );
								mergedOrAdded.Add( wsTab );
							}
							break;
						case TabWorkspaceBehavior.MergeTabOnly:
							ICollection merged = MergeWSTab( ws, tabSrcToAddOrMerge );
							if ( merged != null )
							{
								foreach ( object item in merged )
									mergedOrAdded.Add( item );
							}
							break;
					}  // switch (tabSrcToAddOrMerge.TabWorkspaceBehavior)
				}  // else of if (!bToBeMerged)
			}  // if (wsTab == null)

			// Any addition forces a revision update on the workspace.
			if ( mergedOrAdded.Count != 0 )
				ws.UpdateRevision();  // yea, force an update so that it'll be saved
			return mergedOrAdded;
		}  // MergeOrAddTabToWorkspace()

		/// <summary>
		/// A tab referenced directly is removed as a whole. Otherwise, for a tab from another CUI,
		/// panel references it had merged into this CUI's workspace tabs are removed. Returns true
		/// when anything was removed.
		/// </summary>
		public bool RemoveTabFromWorkspace( Workspace ws, RibbonTabSource tabSrcToRemove )
		{
			// can't be NULL
			if ( ws == null )
				return false;
			if ( tabSrcToRemove == null )
				return false;

			// we should not try to remove the tab that comes from the cui to remove, instead
			// the panel reference in this tab that comes from the cui to remove will be removed
			bool bRemoved = false;

			// if it is the same CUI, we can just look up and remove the wsTab directly
			bool bFromAnotherCui = (tabSrcToRemove.CustomizationSection != customizationSection);

			// wsTab (lenient)
			WSRibbonTabSourceReference wsTab = FindWSTab( ws, tabSrcToRemove, tabSrcToRemove.CustomizationSection.MenuGroup.Name );
			if ( wsTab != null )
			{
				RemoveWSTab( ws, wsTab );
				bRemoved = true;
			}
			// the tab itself is not referenced, might have to remove merged panel references
			else if ( bFromAnotherCui && ws.WorkspaceRibbonRoot.WorkspaceTabs.Count > 0 )
			{
				// Walking backwards keeps the remaining tab indexes valid while panels are
				// removed.
				for ( int i = ws.WorkspaceRibbonRoot.WorkspaceTabs.Count - 1; i >= 0; i-- )
				{
					WSRibbonTabSourceReference wsTabCand = ws.WorkspaceRibbonRoot.WorkspaceTabs[i];
					// find the matching tab of the wsTab
					RibbonTabSource ribTab = customizationSection.MenuGroup.RibbonRoot.FindTab( wsTabCand.TabId );

					if ( ribTab != null )
					{
						// The variable ends up false when any alias is shared, so !match below
						// means the workspace tab shares an alias with the removed tab.
						bool match = true;
						foreach ( string alias in tabSrcToRemove.Aliases )
						{
							if ( ribTab.Aliases.Contains( alias ) )
								match = false;
						}

						if ( !match && wsTabCand.Panels.Count > 0 )
						{
							foreach ( RibbonPanelSourceReference rpsr in tabSrcToRemove.Items )
							{
								for ( int j = wsTabCand.Panels.Count - 1; j >= 0; j-- )
								{
									WSRibbonPanelSourceReference wpsr = wsTabCand.Panels[j];

									string menuGroupName, panelAlias;
									// A merged panel ID holds the owning group and the panel
									// alias. The group is compared case-insensitively with the
									// removed CUI's group, the alias case-sensitively with each
									// panel ID of the removed tab.
									RibbonUtil.SplitId( wpsr.PanelId, out menuGroupName, out panelAlias );

									if ( !String.IsNullOrEmpty( menuGroupName ) && String.Compare( menuGroupName,
											tabSrcToRemove.CustomizationSection.MenuGroup.Name, true ) == 0 &&
											String.Compare( panelAlias, rpsr.PanelId ) == 0 )
									{
										wsTabCand.Panels.Remove( wpsr );
										bRemoved = true;
									}
								}
							}
						}
					}
				}
			}

			if ( bRemoved )
				ws.WorkspaceRibbonRoot.SetIsModified();

			return bRemoved;
		}

		public void RemoveWSTab( Workspace ws, WSRibbonTabSourceReference wsTab )
		{
			ws.WorkspaceRibbonRoot.WorkspaceTabs.Remove( wsTab );
			ws.WorkspaceRibbonRoot.SetIsModified();
		}

		/// <summary>
		/// add a cui to a workspace with the toolbars and menus
		/// </summary>
		public void addToolbarsMenusAndPanelsToWorkspace( CustWrap cui )
		{
			if ( cui == null )
				return;

			// Adds the partial's content to every workspace of this CUI: toolbars marked show, pop
			// menus that have an alias, and ribbon tabs whose DefaultDisplay is AddToWorkspace.
			MenuGroup top = cui.customizationSection.MenuGroup;

			if ( top == null )
				return;

			if ( top.Toolbars != null )
			{
				foreach ( Toolbar tb in top.Toolbars )
				{
					// only add visible toolbars
					if ( tb.ToolbarVisible == ToolbarVisible.show )
					{
						AddWSToolbarToAllWorkspaces( tb, cui );
					}
				}
			}

			if ( top.PopMenus != null )
			{
				foreach ( PopMenu pop in top.PopMenus )
				{
					if ( pop.PopAlias != null )
					{
						AddWSPopToAllWorkspaces( pop, cui );
					}
				}
			}

			// merge ribbon tabs to created Ws ribbons
			if ( top.RibbonRoot != null )
			{
				foreach ( RibbonTabSource rts in top.RibbonRoot.RibbonTabSources )
				{
					if ( rts.DefaultDisplay == DefaultDisplay.AddToWorkspace )	// only add visible tabs
					{
						foreach ( Workspace ws in customizationSection.HeaderSection.Workspaces )
						{
							// Ribbon tabs are placed by their WorkspaceBehavior, using the group
							// name as stored, not uppercased as it is for toolbars and pop menus.
							switch ( rts.WorkspaceBehavior )
							{
								case TabWorkspaceBehavior.AddTabOnly:
									CreateWSTab( ws, rts, top.Name, null );
									break;
								case TabWorkspaceBehavior.MergeOrAddTab:
									ICollection col = MergeWSTab( ws, rts );
									if ( col == null || col.Count == 0 )
									{
										CreateWSTab( ws, rts, top.Name, null );
									}
									break;
								case TabWorkspaceBehavior.MergeTabOnly:
									MergeWSTab( ws, rts );
									break;
								// When an existing workspace tab's source has equal aliases,
								// nothing is added here. Otherwise a tab is created, but only in
								// workspaces that already hold tabs.
								default:
									// we cannot trust the TabWorkspaceBehavior now, because it is not present in 2009, thus cannot trust this value
									// now instead we check whether there are any existing tabs with the same alias, if there are, we try merge with them; otherwise, we create it
									bool toMerge = false;
									foreach ( WSRibbonTabSourceReference wsTabCand in ws.WorkspaceRibbonRoot.WorkspaceTabs )
									{
										// find the matching tab of the wsTab
										RibbonTabSource ribTab = customizationSection.MenuGroup.RibbonRoot.FindTab( wsTabCand.TabId );

										if ( ribTab != null && RibbonUtil.IsEqual( ribTab.Aliases, rts.Aliases ) )
										{
											toMerge = true;
											break;
										}
									}
									if ( !toMerge && ws.WorkspaceRibbonRoot.WorkspaceTabs.Count != 0 )
										CreateWSTab( ws, rts, top.Name, null );
									break;
							}
						}
					}
				}
			}
		}


		internal void	removePartialMenuToolbarsFromAllWorkspaces( string partialMenuGroupName )
		{
			if ( String.IsNullOrEmpty( partialMenuGroupName ) )
				return;

			// Matches are collected first and removed after each workspace's scan, so
			// WorkspaceToolbars is not changed during its foreach. Group names are compared
			// case-insensitively.
			ArrayList toolbarsToBeRemoved = new ArrayList();

			foreach ( Workspace ws in customizationSection.Workspaces )
			{
				foreach ( WorkspaceToolbar wsTB in ws.WorkspaceToolbars )
				{
					if ( String.Compare( wsTB.MenuGroup, partialMenuGroupName, true ) == 0 )
						toolbarsToBeRemoved.Add( wsTB );
				}

				for ( int i = toolbarsToBeRemoved.Count - 1; i >= 0; i-- )
					ws.WorkspaceToolbars.Remove( toolbarsToBeRemoved[i] as WorkspaceToolbar );

				toolbarsToBeRemoved.Clear();
			}
		}

		/// <summary>
		/// Same collect-then-remove pattern as for toolbars, applied to workspace pop menu entries.
		/// </summary>
		internal void	removePartialMenuPopMenusFromAllWorkspaces( string partialMenuGroupName )
		{
			if ( String.IsNullOrEmpty( partialMenuGroupName ) )
				return;

			ArrayList popMenusToBeRemoved = new ArrayList();

			foreach ( Workspace ws in customizationSection.Workspaces )
			{
				foreach ( WorkspacePopMenu wsPM in ws.WorkspacePopMenus )
				{
					if ( String.Compare( wsPM.MenuGroup, partialMenuGroupName, true ) == 0 )
						popMenusToBeRemoved.Add( wsPM );
				}

				for ( int i = popMenusToBeRemoved.Count - 1; i >= 0; i-- )
					ws.WorkspacePopMenus.Remove( popMenusToBeRemoved[i] as WorkspacePopMenu );

				popMenusToBeRemoved.Clear();
			}
		}

		/// <summary>
		/// Tabs owned by the partial are removed. Tabs owned by this CUI stay, but lose panels
		/// whose qualified ID names the partial's group. Workspaces are marked modified only if
		/// something was removed.
		/// </summary>
		internal void removePartialRibbonContentsFromAllWorkspaces( string partialMenuGroupName )
		{
			if ( String.IsNullOrEmpty( partialMenuGroupName ) )
				return;

			string thisCuiName = customizationSection.MenuGroupName;
			bool modified = false;

			foreach ( Workspace ws in customizationSection.Workspaces )
			{
				if ( ws.WorkspaceRibbonRoot.WorkspaceTabs.Count > 0 )
				{
					for ( int i = ws.WorkspaceRibbonRoot.WorkspaceTabs.Count - 1; i >= 0; i-- )
					{
						WSRibbonTabSourceReference wsTab = ws.WorkspaceRibbonRoot.WorkspaceTabs[i];
						if ( String.Compare( wsTab.MenuGroup, partialMenuGroupName, true ) == 0 )
						{
							ws.WorkspaceRibbonRoot.WorkspaceTabs.Remove( wsTab );
							modified = true;
						}
						else if ( String.Compare( wsTab.MenuGroup, thisCuiName, true ) == 0 && wsTab.Panels.Count > 0 )
						{
							for ( int j = wsTab.Panels.Count - 1; j >= 0; j-- )
							{
								WSRibbonPanelSourceReference wsPanel = wsTab.Panels[j];
								string menuGroup = RibbonUtil.ExtractMenuGroupName( wsPanel.PanelId );
								if ( String.Compare( menuGroup, partialMenuGroupName, true ) == 0 )
								{
									wsTab.Panels.Remove( wsPanel );
									modified = true;
								}
							}
						}
					}
				}
			}

			if ( modified )
				customizationSection.SetWorkspacesAreModified();
		}

		/// <summary>
		/// Removes all three kinds of workspace content that belong to the group.
		/// </summary>
		internal void removeMenuGroupItemsFromAllWorkspaces( string menuGroupName )
		{
			removePartialMenuToolbarsFromAllWorkspaces( menuGroupName );
			removePartialMenuPopMenusFromAllWorkspaces( menuGroupName );
			removePartialRibbonContentsFromAllWorkspaces( menuGroupName );
		}

		/// <summary>
		/// Add a partial menu to this menu
		/// </summary>
		/// <param name="partialFile"></param>
		/// <param name="mergeToWorkspaces"></param>
		internal bool	AddPartialMenu( CustWrap partialFile, bool mergeToWorkspaces )
		{
			// The partial's file path is registered in the header before its content is applied.
			customizationSection.HeaderSection.CommonConfiguration.CommonItems.AddPartialMenuToCollection( partialFile.customizationSection.CUIFileName, null );
			foreach ( PopMenu pm in partialFile.customizationSection.MenuGroup.PopMenus )
			{
				if ( pm.TopLevelMenu )
				{
					string popAlias = pm.PopAlias;
					// Top-level menus with a non-empty alias are put on the host menu bar, and
					// only when host services exist.
					if ( popAlias != null && popAlias.Length > 0 && CustomizationSection.HostServices != null )
					{
						CustomizationSection.HostServices.InsertMenuOnMenuBar( partialFile.getMenuGroupName(), popAlias );
					}
				}
			}

			if ( mergeToWorkspaces )
				addToolbarsMenusAndPanelsToWorkspace( partialFile );

			// Recording the partial also sets its ParentCUI, which UpdateMenuGroupName later
			// relies on.
			addPartialCustWrapToHashtable( partialFile );

			// mark the Header.cui as modified
			customizationSection.SetHeaderSectionIsModified();
			customizationSection.SetWorkspacesAreModified();

			return true;
		}

		internal bool	RemovePartialMenu( CustWrap cuiFile )
		{
			if ( cuiFile == null || cuiFile.customizationSection == null )
				return false;

			// Removes the partial from the table, from every workspace by group name, and from the
			// header list.
			removePartialCustWrapFromHashtable( cuiFile );

			removeMenuGroupItemsFromAllWorkspaces( cuiFile.customizationSection.MenuGroupName );

			customizationSection.HeaderSection.CommonConfiguration.CommonItems.RemovePartialMenuFromCollection( cuiFile.customizationSection.CUIFileName );

			return true;
		}


		/// <summary>
		/// Resolves a path to a partial menu, loads it and attaches it with workspace merging.
		/// Returns false when the file is the main CUI or already attached, when it cannot be
		/// loaded, or when its group name clashes.
		/// </summary>
		internal bool	AddPartialMenu( string fileIn )
		{
			if ( String.IsNullOrEmpty( fileIn ) )
				return false;

			string ext = Path.GetExtension( fileIn );
			string file = fileIn;

			// A name with no extension gets the package extension, so mymenu becomes mymenu plus
			// that extension; any other extension is rejected.
			if ( String.IsNullOrEmpty( ext ) )
				file = Path.ChangeExtension( file, CustomizationSection.EXTENSION_OPC );
			else if ( !Util.IsEqualNoCase( ext, CustomizationSection.EXTENSION_OPC ) )
				return false;

			// A file not found as given is searched for by the host, and only inside a host
			// session.
			if ( !File.Exists( file ) )
			{
				// Support specifying exclusively a file name
				// Look for file in support path
				if ( CustomizationSection.InQuadatorSession == false || CustomizationSection.HostServices == null )
					return false;

				string filePathName = CustomizationSection.HostServices.FindFile( file );
				if ( String.IsNullOrEmpty( filePathName ) )
					return false;
				file = filePathName;
			}
			// A partial with the same base name as the main CUI is rejected.
			if ( Util.IsEqualNoCase( Path.GetFileNameWithoutExtension( file ), customizationSection.CUIFileBaseName ) )
				return false;

			// When the table and the header list hold the same number of entries, duplicates are
			// found by file name. Otherwise the header list is checked for the exact path string.
			if ( mPartialCUIs.Count == customizationSection.PartialCuiFiles.Count )
			{
				if ( findPartialCUI( file ) != null )
					return false;
			}
			else
			{
				if ( customizationSection.PartialCuiFiles.Contains( file ) )
					return false;
			}

			CustomizationSection cui = null;

			try
			{
				// Any failure while loading the file returns false instead of throwing.
				cui = new CustomizationSection( file, true, false );
			}
			catch ( System.Exception )
			{
				return false;
			}

			if ( cui == null )
				return false;

			// A partial whose group name equals this CUI's group name is rejected.
			if ( customizationSection.MenuGroupName == cui.MenuGroupName )
				return false;

			// check whether there is an existing menugroup with the same name
			if ( CustomizationSection.InQuadatorSession )
			{
				// Inside a host session, group names already loaded by the host are rejected;
				// outside one, only the partial table is checked.
				ArrayList msnames = CustomizationSection.HostServices.GetLoadedMenuGroupNames();
				if ( msnames.Contains( cui.MenuGroupName ) )
					return false;
			}
			else
			{
				if ( getPartialCUI( cui.MenuGroupName ) != null )
					return false;
			}

			return AddPartialMenu( cui.CUI, true );
		}

		/// <summary>
		/// Uses the same extension rules as AddPartialMenu. A loaded partial is found by file name,
		/// or else loaded from disk when the file exists. Without either, only the header entry is
		/// removed, along with workspace items for menuGroupName when it is given.
		/// </summary>
		internal bool	RemovePartialMenu( string fileIn, string menuGroupName )
		{
			if ( String.IsNullOrEmpty( fileIn ) )
				return false;

			string ext = Path.GetExtension( fileIn );
			string file = fileIn;

			if ( String.IsNullOrEmpty( ext ) )
				file = Path.ChangeExtension( file, CustomizationSection.EXTENSION_OPC );
			else if ( !Util.IsEqualNoCase( ext, CustomizationSection.EXTENSION_OPC ) )
				return false;

			if ( Util.IsEqualNoCase( Path.GetFileNameWithoutExtension( file ), customizationSection.CUIFileBaseName ) )
				return false;

			CustWrap wcw = findPartialCUI( file );

			// check whether it's a non-spec partial Menu
			if ( wcw == null )
			{
				try
				{
					if ( File.Exists( file ) )
					{
						// A load failure here is swallowed and handled the same as a missing
						// partial.
						CustomizationSection cs = new CustomizationSection( file );

						if ( cs != null )
						{
							wcw = cs.CUI;
						}
					}
				}
				catch ( System.Exception )
				{
				}
			}

			if ( wcw != null )
				return RemovePartialMenu( wcw );

			// otherwise, it's probablly a spec cui, just remove it from the file form
			customizationSection.HeaderSection.CommonConfiguration.CommonItems.RemovePartialMenuFromCollection( file );

			if ( !String.IsNullOrEmpty( menuGroupName ) )
				removeMenuGroupItemsFromAllWorkspaces( menuGroupName );

			return true;
		}

		/// <summary>
		/// Swaps the partial's file entry in the header and marks the header modified; it always
		/// returns true.
		/// </summary>
		public bool		ReplacePartialMenuName( string newFile, string oldFile )
		{
			customizationSection.HeaderSection.CommonConfiguration.CommonItems.ReplacePartialMenu( newFile, oldFile );

			// mark the Header.cui as modified
			customizationSection.SetHeaderSectionIsModified();

			return true;
		}

		public WorkspacePopMenu UpdateWSPop( string UID, string menuGroup, string pUID, int display )
		{
			if ( currWorkspace == null || menuGroup == null || (pUID == null && UID == null) )
				return null;

			// The entry is matched by pop menu ID and group. A new entry is given both the pop
			// menu ID and the entry UID.
			WorkspacePopMenu wp = currWorkspace.WorkspacePopMenus.FindWorkspacePopMenu( pUID, menuGroup );

			if ( wp == null )
			{
				// add a new one
				wp = new WorkspacePopMenu( currWorkspace, pUID );
				wp.ElementID = UID;
			}

			if ( wp == null )
				return null;

			wp.Display = display;
			wp.MenuGroup = menuGroup;

			wp.SetIsModified();

			return wp;
		}

		public WorkspaceToolbar CreateWSToolbar( Workspace ws, Toolbar tb, CustWrap tbFile )
		{
			// The match uses the uppercased group name of the owning CUI; null means the entry
			// already exists.
			WorkspaceToolbar wst = ws.WorkspaceToolbars.FindWorkspaceToolbar( tb.ElementID, tbFile.getMenuGroupName() );

			if ( wst != null )
				return null;  // already contained

			wst = new WorkspaceToolbar( ws, tb );

			ws.SetIsModified();

			return wst;
		}

		public WorkspaceQuickAccessToolbar CreateWSQuickAccessToolbar( Workspace ws, QuickAccessToolbar tb, CustWrap tbFile )
		{
			// A workspace holds one quick access toolbar entry. Nothing is created when that entry
			// already names the same group and toolbar; otherwise a new entry is built for the
			// toolbar.
			if ( ws.WorkspaceQuickAccessToolbar != null &&
					ws.WorkspaceQuickAccessToolbar.MenuGroup == tbFile.getMenuGroupName() &&
					ws.WorkspaceQuickAccessToolbar.ToolbarId == tb.ElementID )
				return null;	// already contained

			WorkspaceQuickAccessToolbar rv = new WorkspaceQuickAccessToolbar( ws, tb );

			ws.SetIsModified();

			return rv;
		}

		public void AddWSToolbarToAllWorkspaces( Toolbar tb, CustWrap cui )
		{
			if ( customizationSection.HeaderSection == null
					|| customizationSection.HeaderSection.Workspaces == null )
				return;

			foreach ( Workspace ws in customizationSection.HeaderSection.Workspaces )
			{
				WorkspaceToolbar wst = CreateWSToolbar( ws, tb, cui );
				if ( wst != null )
				{
					// Only newly created entries are set to display; existing entries keep their
					// setting.
					wst.Display = 1;  // Display - else there is no point adding it
				}
			}
		}

		public void AddWSQuickAccessToolbarToAllWorkspaces( QuickAccessToolbar tb, CustWrap cui )
		{
			// This has to be called after the QAT has been parsed and after the menu gorup name that owns this
			// tb has be parsed so that the tb has this info
			if ( customizationSection.HeaderSection == null || customizationSection.HeaderSection.Workspaces == null )
				return;

			foreach ( Workspace ws in customizationSection.HeaderSection.Workspaces )
				CreateWSQuickAccessToolbar( ws, tb, cui );
		}

		public void RemoveWSToolbarFromAllWorkspaces( Toolbar tb, CustWrap cui )
		{
			if ( customizationSection.HeaderSection == null
					|| customizationSection.HeaderSection.Workspaces == null )
				return;

			foreach ( Workspace ws in customizationSection.HeaderSection.Workspaces )
			{
				WorkspaceToolbar wst = FindWSToolbar( ws, tb, cui.getMenuGroupName() );
				if ( wst != null )
				{
					ws.WorkspaceToolbars.Remove( wst );
					ws.SetIsModified();
				}
			}
		}

		public WorkspaceToolbar FindWSToolbar( Workspace ws, Toolbar toolbar, string menuGroup )
		{
			if ( ws == null || toolbar == null )
				throw new ArgumentNullException();

			foreach ( WorkspaceToolbar wsTB in ws.WorkspaceToolbars )
			{
				// ID and group are compared case-sensitively with ==.
				if ( wsTB.ToolbarId == toolbar.ElementID
						&& wsTB.MenuGroup == menuGroup )
					return wsTB;
			}

			return null;
		}

		public WorkspaceToolbar UpdateWSToolbar( string UID, string menuGroup, string pUID, int display,
				int toolbarOrient, int float_x, int float_y, int rows, int dock_row, int dock_column )
		{
			if ( currWorkspace == null || menuGroup == null || (pUID == null && UID == null) )
				return null;

			WorkspaceToolbar wt = null;

			// The entry is found by toolbar ID and group, or created with both IDs. Display,
			// orientation, position, rows and dock slot are then overwritten from the arguments.
			wt = currWorkspace.WorkspaceToolbars.FindWorkspaceToolbar( pUID, menuGroup );

			if ( wt == null )
			{
				// add a new one
				wt = new WorkspaceToolbar( currWorkspace, pUID );
				wt.ElementID = UID;
			}

			if ( wt == null )
				return null;

			wt.Display = display;
			wt.MenuGroup = menuGroup;

			// The integer orientation is cast straight to ToolbarOrient.
			wt.ToolbarOrient = (ToolbarOrient) toolbarOrient;
			wt.XCoordinate = float_x;
			wt.YCoordinate = float_y;

			wt.Rows = rows;

			wt.DockRow = dock_row;
			wt.DockColumn = dock_column;

			wt.SetIsModified();

			return wt;
		}

		public WorkspaceQuickAccessToolbar FindWSQuickAccessToolbar( Workspace ws, QuickAccessToolbar toolbar, string menuGroup )
		{
			if ( ws == null || toolbar == null )
				throw new ArgumentNullException();

			WorkspaceQuickAccessToolbar qat = ws.WorkspaceQuickAccessToolbar;
			// Matches only the workspace's single entry, on both toolbar ID and group.
			if ( qat != null && qat.ToolbarId == toolbar.ElementID && qat.MenuGroup == menuGroup )
				return qat;

			return null;
		}

		public void RemoveWSPop( Workspace ws, WorkspacePopMenu wspop )
		{
			ws.WorkspacePopMenus.Remove( wspop );
			ws.SetIsModified();
		}

		public void RemoveWSPop( Workspace ws, PopMenu popmenu, string frmMenugrp )
		{
			WorkspacePopMenu wspop = FindWSPop( ws, popmenu, frmMenugrp );
			if ( wspop != null ) // should never be null
			{
				ws.WorkspacePopMenus.Remove( wspop );
				ws.SetIsModified();
			}
		}

		public void RemoveWSToolbar( Workspace ws, WorkspaceToolbar wstb )
		{
			ws.WorkspaceToolbars.Remove( wstb );
			ws.SetIsModified();
		}

		public void RemoveWSToolbar( Workspace ws, Toolbar toolbar, string frmMenugrp )
		{
			WorkspaceToolbar wst = FindWSToolbar( ws, toolbar, frmMenugrp );
			if ( wst != null ) // should never be null
			{
				ws.WorkspaceToolbars.Remove( wst );
				ws.SetIsModified();
			}
		}



		#region Module member functions

		#region CreateMacroGroup

		/// <summary>
		/// Creates a new macro group in the collection of macro groups
		/// </summary>
		private MacroGroup CreateMacroGroup( string grpName )
		{
			// Returns an existing group with the exact name, or a new group bound to the menu
			// group. For the User name, GetMacroGrpByName already returns an in-memory group that
			// is not in the collection, so that group is returned.
			MacroGroup m_macGrp = null;

			//Search if the macro group already exists
			m_macGrp = GetMacroGrpByName( grpName );
			if ( m_macGrp != null )
				return m_macGrp;

			m_macGrp = new MacroGroup( grpName, CustomizationSection.IsBldEnv(), customizationSection.MenuGroup );
			return m_macGrp;
		}
		#endregion
		#region GetMacroGrpByName

		/// <summary>
		/// Find the macro group with a given name in the macro group list
		/// </summary>
		public MacroGroup GetMacroGrpByName( string grpName )
		{
			if ( customizationSection.MenuGroup.MacroGroups != null )
			{
				foreach ( MacroGroup m in customizationSection.MenuGroup.MacroGroups )
				{
					// The name comparison is case-sensitive.
					if ( m.Name == grpName )
					{
						return m;
					}
				}

				//Create a user macrogroup in memory even if its not  in the collection
				if ( grpName == UserMacroGrp )
				{
					// Each call for the User name with no stored group builds a fresh group that
					// is not added to the collection.
					MacroGroup temp = new MacroGroup( UserMacroGrp, CustomizationSection.IsBldEnv(), customizationSection.MenuGroup );
					return temp;
				}
			}
			return null;
		}
		#endregion
		#region GetMacroGrp

		/// <summary>
		/// Returns the Macro Group for Classic Main. In case of exceptions, we should return "User"
		/// MacroGroup
		/// </summary>
		public MacroGroup GetMacroGrp()
		{
			// In the build environment the first class A group is returned. Otherwise, and when
			// there is none, the first group that is not class A is returned, and then the User
			// group.
			if ( customizationSection.MenuGroup.MacroGroups != null )
			{
				if ( CustomizationSection.IsBldEnv() )
				{
					// in the build environment, return the first class A group
					foreach ( MacroGroup m in customizationSection.MenuGroup.MacroGroups )
					{
						if ( m.IsClassA() )
							return m;
					}
				}

				// Find the first non class A group in the collection
				foreach ( MacroGroup m in customizationSection.MenuGroup.MacroGroups )
				{
					if ( m.IsClassA() == false )
						return m;
				}
			}

			return GetMacroGrpByName( UserMacroGrp );
		}
		#endregion
		#region CreateNewMenuMacro

		/// <summary>
		/// Create a new menu macro in the user macro group
		/// </summary>
		public MenuMacro CreateNewMenuMacro()
		{
			// Numbers the default name from 1 upward and takes the first number no macro in the
			// group uses, compared ordinally: with base1 and base2 taken, base3 is used. The new
			// macro gets a fixed default command string.
			MenuMacro newMenuMacro;
			//Create a new menu macro in the User macro group
			MacroGroup userMacGrp = GetMacroGrp();

			string basemacname = LocalAPIResources.GetString( "CSTW_DefaultMacroName" );
			string uMName = basemacname;
			bool foundsamename = true;
			MenuMacroCollection MenuMacs = userMacGrp.MenuMacros;
			int totalMacros = MenuMacs.Count;
			int i = 0, j;

			while ( foundsamename )
			{
				i++;
				uMName = basemacname + i.ToString();
				foundsamename = false;
				for ( j = 0; j < totalMacros; j++ )
				{
					if ( String.CompareOrdinal( MenuMacs[j].macro.Name, uMName ) == 0 )
					{
						foundsamename = true;
						break;
					}
				}
			}

			newMenuMacro = new MenuMacro( userMacGrp, uMName, "^C^C", null );
			return newMenuMacro;
		}
		#endregion
		#region CreateMenuMacro

		/// <summary>
		/// Create a menu macro, given command, label and tag
		/// </summary>
		private MenuMacro CreateMenuMacro( MacroGroup grp, string name, string command, string tag )
		{
			// These overloads fill the optional values with nulls and Any, and all use the Lenient
			// matching.
			return CreateMenuMacro( grp, name, command, tag, null, MacroType.Any, null, null, null, MatchHeuristics.Lenient );
		}

		/// <summary>
		/// Create a menu macro, given command, label, tag and a stock image name
		/// </summary>
		private MenuMacro CreateMenuMacro( MacroGroup grp, string name, string command, string tag, string labelID )
		{
			return CreateMenuMacro( grp, name, command, tag, null, MacroType.Any, null, null, labelID, MatchHeuristics.Lenient );
		}

		/// <summary>
		/// Create a menu macro, given command, label, tag and macro type
		/// </summary>
		private MenuMacro CreateMenuMacro( MacroGroup grp, string name, string command, string tag, MacroType mType, string labelID )
		{
			return CreateMenuMacro( grp, name, command, tag, null, mType, null, null, labelID, MatchHeuristics.Lenient );
		}

		/// <summary>
		/// Create a menu macro, given command, label, tag and images
		/// </summary>
		private MenuMacro CreateMenuMacro( MacroGroup grp, string name, string command, string tag, string helpStr, string smlImage, string lgImage, string labelID )
		{
			return CreateMenuMacro( grp, name, command, tag, helpStr, MacroType.Any, smlImage, lgImage, labelID, MatchHeuristics.Lenient );
		}

		private string getNameCommand( string name, string command )
		{
			// Lowercased name, empty when null, followed by the lowercased command: Line and _LINE
			// give line_line. A null command throws.
			String toReturn = ((name != null) ? name.ToLower() : String.Empty) + command.ToLower();
			return toReturn;
		}

		private string getNameCommand( MenuMacro menuMac )
		{
			String toReturn = ((menuMac.macro.Name != null) ? menuMac.macro.Name.ToLower() : String.Empty) + menuMac.macro.Command.ToLower();
			return toReturn;
		}

		/// <summary>
		/// Create a menu macro based on the command, label, tag, helpstring, command type
		/// and command small and large images
		/// </summary>
		private MenuMacro CreateMenuMacro(
				MacroGroup grp,
				string name,
				string command,
				string tag,
				string helpStr,
				MacroType mType,
				string smlImage,
				string lgImage,
				string labelID,
				MatchHeuristics action )
		{
			// A null command creates nothing. A null group falls back to the User group.
			if ( command == null )
				return null;

			if ( grp == null )
			{
				//If user macro group is not found, create it
				grp = GetMacroGrpByName( UserMacroGrp );
				if ( grp == null )
					grp = CreateMacroGroup( UserMacroGrp );
			}

			//Check if macro already exists for this command with the same name
			MenuMacro mac = _CustomizationSection.findSimilarMacro( name, command, mType );

			//Check if the macro already exists for this command
			if ( mac == null && action == MatchHeuristics.Lenient && Util.IsEmpty( command ) == false )
				mac = _CustomizationSection.findSimilarMacro( null, command, mType );

			//Fix up the Helpstring
			if ( mac != null )
			{
				// An existing match is merged with the new name, help text, type and images and
				// returned. In that case the tag is not recorded and the name-and-command table is
				// not updated.
				mac.Merge( name, helpStr, mType, smlImage, lgImage );
				return mac;
			}

			MenuMacro sm = new MenuMacro( grp, name, command, tag, helpStr, mType, smlImage, lgImage, labelID );//new instance
			// Only newly created macros record their tag, so help strings can later be found
			// through the macro's UID.
			AddToMigrateMap( sm.ElementID, tag );

			if ( sm.macro.Command != null )
			{
				if ( sm.macro.Command.Length > 0 && !nameAndCommandTable.Contains( getNameCommand( sm ) ) )
					nameAndCommandTable.Add( getNameCommand( sm ), sm );
			}

			return sm;
		}

		/// <summary>
		/// Create a menu macro based on the command, label, tag, command type
		/// and command small and large image sources.
		/// Scan the for matches using older rules only.  Legacy menu macros
		/// should only match legacy menu macros of the same command.
		/// Do not search for macros with the label (LABEL_STATIC_ID label
		/// attribute) containing the caption or any other attribute
		/// </summary>
		private MenuMacro LegacyCreateMenuMacro( MacroGroup grp, string name, string command, string tag, MacroType mType, string labelID )
		{
			return CreateMenuMacro( grp, name, command, tag, null, mType, null, null, labelID, MatchHeuristics.Strict );
		}

		#endregion

		#region BuildMenu

		/// <summary>
		/// Entry point into MNUParser
		/// </summary>
		public int BuildMenu( ManItemData mcurrent )
		{
			// Called by the parser once for each token, and returns the number of errors found in
			// that token. Label and tag are trimmed before any use. Section headers set section,
			// aliasList and bNewSection, and items are then routed by the current section.
			int errorsfound = 0;

			mcurrent.pLabel_string = mcurrent.pLabel_string.Trim();
			mcurrent.pTag_string = mcurrent.pTag_string.Trim();

			// The first token links the section to this object if it has no CUI yet.
			if ( customizationSection.CUI == null )
				customizationSection.CUI = this;

			switch ( (MenuSection) mcurrent.nNewToken )
			{
				case MenuSection.MENUGROUP_SECTION:
					if ( mcurrent.pLabel_string == null )
					{
						string msg = String.Format( LocalAPIResources.GetString( "CSTW_Conv_Warning" ),
								mcurrent.nFileLine, LocalAPIResources.GetString( "CSTW_Conv_Warning_NoMenuGroupName" ) );

						if ( bShowMsgBox )
							messages.Show( msg, LocalAPIResources.GetString( "CSTW_Conv_Warning_Title" ) );
						else
							messages.WriteMessage( msg );

						errorsfound++;
					}
					else if ( !Util.IsEmpty( customizationSection.MenuGroup.Name ) )
					{
						string msg = String.Format( LocalAPIResources.GetString( "CSTW_Conv_Warning" ),
								mcurrent.nFileLine, LocalAPIResources.GetString( "CSTW_Conv_Warning_TooManyMenuGroups" ) );

						if ( bShowMsgBox )
							messages.Show( msg, LocalAPIResources.GetString( "CSTW_Conv_Warning_Title" ) );
						else
							messages.WriteMessage( msg );

						//Stop any more processing because we have a problem
						errorsfound = Parser.nMaxErrs;
					}
					else
					{
						customizationSection.MenuGroup.Name = mcurrent.pLabel_string;
						// The macro group is named after the menu group: ACAD gives ACADMacros.
						string macroGrpName = mcurrent.pLabel_string + "Macros";
						currMacroGrp = CreateMacroGroup( macroGrpName );
					}
					break;

				case MenuSection.BUTTON_SECTION:
				case MenuSection.AUX_SECTION:
				case MenuSection.POP_SECTION:
				case MenuSection.IMAGE_SECTION:
				case MenuSection.SCREEN_SECTION:
				case MenuSection.TABLET_SECTION:
				case MenuSection.ACCELERATORS_SECTION:
				case MenuSection.HELPSTRINGS_SECTION:
				case MenuSection.TOOLBARS_SECTION:
					// A section that arrives before any group name names the group after the file:
					// c:\m\custom.mnu gives custom, and an empty result gives GROUP.
					if ( customizationSection.MenuGroup == null || customizationSection.MenuGroup.Name == null )
					{
						//If menu group name is not specified then
						//use the mnu filename as the menu group name
						string mnuGroup = null;

						mnuGroup = Path.GetFileNameWithoutExtension( _CustomizationSection.CUIFileName );
						if ( mnuGroup == null || mnuGroup.Length == 0 )
							mnuGroup = "GROUP"; //If all else fails name it GROUP

						customizationSection.MenuGroup.Name = mnuGroup;
					}
					// A new section closes any submenus still open from the previous one.
					if ( currPopMenu != null )
						TerminateAllOpenSubMenus();

					section = (MenuSection) mcurrent.nNewToken;
					aliasList.Clear();
					if ( mcurrent.nNewToken != (int) MenuSection.TOOLBARS_SECTION )
						aliasList.Add( mcurrent.pLabel_string );

					bNewSection = true;
					break;

				case MenuSection.SUB_SECTION:
					if ( customizationSection.MenuGroup == null )
					{
						string msg = String.Format( LocalAPIResources.GetString( "CSTW_Conv_Warning" ),
								mcurrent.nFileLine, LocalAPIResources.GetString( "CSTW_Conv_Warning_MenuGroupFirst" ) );

						if ( bShowMsgBox )
							messages.Show( msg, LocalAPIResources.GetString( "CSTW_Conv_Warning_Title" ) );
						else
							messages.WriteMessage( msg );

						errorsfound++;
					}
					else
					{
						// Subsection labels add further aliases to the container the next item
						// creates.
						aliasList.Add( mcurrent.pLabel_string );
						bNewSection = true;
					}
					break;

				case MenuSection.SUB_SECTION_LINE:
					if ( customizationSection.MenuGroup == null )
					{
						string msg = String.Format( LocalAPIResources.GetString( "CSTW_Conv_Warning" ),
								mcurrent.nFileLine, LocalAPIResources.GetString( "CSTW_Conv_Warning_MenuGroupFirst" ) );

						if ( bShowMsgBox )
							messages.Show( msg, LocalAPIResources.GetString( "CSTW_Conv_Warning_Title" ) );
						else
							messages.WriteMessage( msg );

						errorsfound++;
					}
					else
					{
						aliasList.Add( mcurrent.pLabel_string );
						// The start line is kept for the screen menu built from this subsection.
						startLine = mcurrent.nStartLine;
						bNewSection = true;
					}
					break;

				case MenuSection.BLANK_LINE:
					if ( section == MenuSection.SCREEN_SECTION )
					{
						// In a screen section, a blank line right after a header creates the
						// screen menu before the blank line is added.
						if ( bNewSection && aliasList.Count > 0 )
						{
							currScreenMenu = new ScreenMenu( customizationSection.MenuGroup, aliasList[0], aliasList, startLine, false );
							aliasList.Clear();
							bNewSection = false;
						}
						if ( currScreenMenu != null )
							currScreenMenu.AddBlankLine();
					}
					break;

				case MenuSection.ITEM_STRING:
					string LabelId = null, TestId = null;

					// Strips every embedded label ID from the label; when several are present, the
					// last one extracted is used.
					do
					{
						TestId = GetLabelID(ref mcurrent.pLabel_string);
						if (TestId != null)
							LabelId = TestId;
					} while (TestId != null);

					switch ( section )
					{
						case MenuSection.TOOLBARS_SECTION:
							if ( bNewSection )
							{
								// The first item after a toolbar header defines the toolbar and
								// has to carry the null tool type.
								if ( mcurrent.kToolType != (int) QuadatorMacroType.QUADATOR_MACRO_TYPE_NULL )
								{
									string msg = String.Format( LocalAPIResources.GetString( "CSTW_Conv_Warning" ),
											mcurrent.nFileLine, LocalAPIResources.GetString( "CSTW_Conv_Warning_ToolbarDef" ) );

									if ( bShowMsgBox )
										messages.Show( msg, LocalAPIResources.GetString( "CSTW_Conv_Warning_Title" ) );
									else
										messages.WriteMessage( msg );

									errorsfound++;
									break;
								}
								if ( mcurrent.pLabel_string == null || mcurrent.pLabel_string.Length == 0 )
								{
									errorsfound++;
									break;
								}
								string alias = mcurrent.pLabel_string;
								alias = alias.Trim();
								// The alias is trimmed and its spaces become underscores: My Tools
								// gives My_Tools. It is added only when not already present,
								// ignoring case.
								alias = alias.Replace( " ", "_" ); // the alias should not contain a space ' '
								if ( Util.CaseInsensitiveIndexOf( aliasList, alias ) == -1 ) // we don't want to have duplicates
									aliasList.Add( alias );

								// The toolbar keeps the label as given, while the alias list gets
								// the underscored form.
								currToolbar = new Toolbar( mcurrent.pLabel_string, null, mcurrent.pTag_string, aliasList,
										mcurrent.bToolbarOn, (ToolbarOrient) mcurrent.kOrientation, mcurrent.nXCoordinate,
										mcurrent.nYCoordinate, mcurrent.nRow,
										customizationSection.MenuGroup );

								AddToMigrateMap( currToolbar.ElementID, mcurrent.pTag_string );

								aliasList.Clear();
								bNewSection = false;
								break;
							}
							if ( mcurrent.kToolType == (int) QuadatorMacroType.QUADATOR_MACRO_TYPE_NULL )
							{
								string msg = String.Format( LocalAPIResources.GetString( "CSTW_Conv_Warning" ),
										mcurrent.nFileLine, LocalAPIResources.GetString( "CSTW_Conv_Warning_NoToolbarAlias" ) );

								if ( bShowMsgBox )
									messages.Show( msg, LocalAPIResources.GetString( "CSTW_Conv_Warning_Title" ) );
								else
									messages.WriteMessage( msg );

								errorsfound++;
								break;
							}
							// A space item becomes a separator button appended at the end, with
							// index -1.
							if ( mcurrent.kToolType == (int) QuadatorMacroType.QUADATOR_MACRO_TYPE_SPACE )
							{
								new ToolbarButton( currToolbar, -1 );
								break;
							}
							if ( mcurrent.kToolType == (int) QuadatorMacroType.QUADATOR_MACRO_TYPE_MACRO )
							{
								MenuMacro m5 = CreateMenuMacro(currMacroGrp, mcurrent.pLabel_string, mcurrent.pExec_string, mcurrent.pTag_string, null,
										mcurrent.pSmlImage, mcurrent.pLgImage, LabelId);
								new ToolbarButton( m5.ElementID, mcurrent.pLabel_string, currToolbar, -1 );
							}
							if ( mcurrent.kToolType == (int) QuadatorMacroType.QUADATOR_MACRO_TYPE_CONTROL )
							{
								new ToolbarControl( (ControlType) mcurrent.kControlType, currToolbar );
							}
							// Macro and control items stop here; only submenu items go on to
							// create a flyout.
							if ( mcurrent.kToolType != (int) QuadatorMacroType.QUADATOR_MACRO_TYPE_SUBM )
								break;

							ToolbarFlyout tf = new ToolbarFlyout(mcurrent.pLabel_string, mcurrent.pTag_string, mcurrent.pToolAlias,
									mcurrent.pSmlImage, mcurrent.pLgImage, mcurrent.bToolbarOwnIcon,
									currToolbar, -1 );

							AddToMigrateMap( tf.ElementID, mcurrent.pTag_string );
							break;

						case MenuSection.HELPSTRINGS_SECTION:
							// The help string table is created when the first help string is
							// parsed.
							if ( m_migrateHelpStringsTable == null )
								m_migrateHelpStringsTable = new System.Collections.Hashtable( initArraySize ); // this sets initial hash array to 2k

							XlateString helpStr = new XlateString();

							// Without an embedded label ID, an ID is issued from the UID table for
							// the new string.
							if ( LabelId == null || LabelId.Length == 0 )
								LabelId = customizationSection.UIDTable.IssueStringID( helpStr );

							helpStr.Text = mcurrent.pLabel_string;
							helpStr.UID = LabelId;

							// The first help string for a tag wins; later ones with the same
							// uppercased tag are dropped.
							XlateString xs = m_migrateHelpStringsTable[mcurrent.pTag_string.ToUpper()] as XlateString;
							if ( xs != null )
								break;

							m_migrateHelpStringsTable.Add( mcurrent.pTag_string.ToUpper(), helpStr );
							break;

						case MenuSection.ACCELERATORS_SECTION:
							if ( mcurrent.pKey == null || mcurrent.pKey.Length == 0 )
							{
								string msg = String.Format( LocalAPIResources.GetString( "CSTW_Conv_Warning" ),
										mcurrent.nFileLine, LocalAPIResources.GetString( "CSTW_Conv_Warning_NoAccel" ) );

								if ( bShowMsgBox )
									messages.Show( msg, LocalAPIResources.GetString( "CSTW_Conv_Warning_Title" ) );
								else
									messages.WriteMessage( msg );

								errorsfound++;
								break;
							}
							// An accelerator with no modifier keys is valid only with the
							// virtual-key flag.
							if ( mcurrent.pAccelKeys == null || mcurrent.pAccelKeys.Length == 0 )
							{
								//If you dont specify a modifier key then make sure you are
								//using VIRTUALKEY option otherwise its invalid
								if ( !mcurrent.bUseVirtual )
								{
									string msg = String.Format( LocalAPIResources.GetString( "CSTW_Conv_Warning" ),
											mcurrent.nFileLine, LocalAPIResources.GetString( "CSTW_Conv_Warning_NoModifier" ) );

									if ( bShowMsgBox )
										messages.Show( msg, LocalAPIResources.GetString( "CSTW_Conv_Warning_Title" ) );
									else
										messages.WriteMessage( msg );

									errorsfound++;
									break;
								}
							}

							if ( !mcurrent.bUseTag )
							{
								//Create a new macro
								string macname = null;

								// The macro name joins the modifiers and the key: M and K give
								// M+K, and with no modifiers the name is the key alone.
								if ( mcurrent.pAccelKeys == null || mcurrent.pAccelKeys.Length == 0 )
									macname = mcurrent.pKey;
								else
									macname = mcurrent.pAccelKeys + "+" + mcurrent.pKey;

								MenuMacro m3 = CreateMenuMacro( currMacroGrp, macname, mcurrent.pExec_string, mcurrent.pTag_string );
								new MenuAccelerator( m3, mcurrent.pAccelKeys, mcurrent.pKey, mcurrent.bUseVirtual,
										customizationSection.MenuGroup );
							}
							else
							{
								// Don't create a new macro Instead search for the macro
								MenuMacro m3 = (MenuMacro) _CustomizationSection.UIDTable[mcurrent.pTag_string];
								// With the tag flag set, the tag is used as a macro UID. An
								// unknown UID skips the accelerator without counting an error.
								if ( m3 == null )
									break;

								new MenuAccelerator( m3, mcurrent.pAccelKeys, mcurrent.pKey, mcurrent.bUseVirtual,
										customizationSection.MenuGroup );
							}
							break;

						case MenuSection.BUTTON_SECTION:
							// The first item after the header creates the button group and sets
							// the name format; every item, the first included, then becomes a
							// button.
							if ( bNewSection ) // first button
							{
								currBtnGroup = new ButtonGroup( customizationSection.MenuGroup, aliasList, BUTTONPREFIX.BUTTONS );
								currBtnNamePrefix = LocalAPIResources.GetString( "CSTW_Conv_ButtonMacro" );

								bNewSection = false;
								aliasList.Clear();
							}

							if ( currBtnGroup == null )
								break;

							// The counter fills the {0} slot of the format: count 5 gives the name
							// with 5 in it.
							string btnMacName1 = String.Format( currBtnNamePrefix, btnCnt );
							// Button macros are matched strictly and typed Legacy, while AUX
							// buttons below use lenient matching with type Any.
							MenuMacro m2 = LegacyCreateMenuMacro(currMacroGrp, btnMacName1, mcurrent.pExec_string, mcurrent.pTag_string,
										MacroType.Legacy, null);
							new ButtonItem( currBtnGroup, m2 );
							btnCnt++;
							break;

						case MenuSection.AUX_SECTION:
							if ( bNewSection ) // first button
							{
								currBtnGroup = new ButtonGroup( customizationSection.MenuGroup, aliasList, BUTTONPREFIX.AUX );
								currBtnNamePrefix = LocalAPIResources.GetString( "CSTW_Conv_ButtonMacro" );

								bNewSection = false;
								aliasList.Clear();
							}

							if ( currBtnGroup == null )
								break;

							string btnMacName2 = String.Format( currBtnNamePrefix, btnCnt );
							MenuMacro m1 = CreateMenuMacro(currMacroGrp, btnMacName2, mcurrent.pExec_string, mcurrent.pTag_string);
							new ButtonItem( currBtnGroup, m1 );
							btnCnt++;
							break;

						case MenuSection.IMAGE_SECTION:
							// An image item with no label is labelled with its slide name.
							if ( mcurrent.pLabel_string == null || mcurrent.pLabel_string.Length == 0 )
								mcurrent.pLabel_string = mcurrent.pSldname;

							// The first item after the header names and creates the image menu and
							// adds no item itself.
							if ( bNewSection ) // first button
							{
								currIconMenu = new ImageMenu( customizationSection.MenuGroup, mcurrent.pLabel_string, aliasList );

								aliasList.Clear();
								bNewSection = false;
								break;
							}

							MenuMacro m4 = LegacyCreateMenuMacro(currMacroGrp, mcurrent.pLabel_string, mcurrent.pExec_string, mcurrent.pTag_string,
										MacroType.Legacy, LabelId);
							new ImageMenuItem( currIconMenu, m4, mcurrent.pSldname, mcurrent.pSldlib );
							break;

						case MenuSection.TABLET_SECTION:
							// Unlike other sections, aliasList is not cleared here, because later
							// items use aliasList[0] to build default labels.
							if ( bNewSection ) // first button
							{
								currTabletMenu = new TabletMenu( customizationSection.MenuGroup, aliasList );
								bNewSection = false;
							}

							// An item whose command is only a backslash becomes a blank line.
							if ( mcurrent.pExec_string.Trim() == "\\" )
							{
								currTabletMenu.AddBlankLine();
								break;
							}

							string xdefaultLabelString;
							// An unlabelled item is named from the first alias and its command:
							// TABLET1 and LINE give TABLET1LINE.
							if ( mcurrent.pLabel_string != null && mcurrent.pLabel_string.Length > 0 )
								xdefaultLabelString = mcurrent.pLabel_string;
							else
								xdefaultLabelString = aliasList[0] + mcurrent.pExec_string;

							MenuMacro m = LegacyCreateMenuMacro(currMacroGrp, xdefaultLabelString, mcurrent.pExec_string, mcurrent.pTag_string,
										MacroType.Legacy, null);

							new TabletMenuItem( currTabletMenu, m );
							break;

						case MenuSection.SCREEN_SECTION:
							if ( bNewSection )
							{
								currScreenMenu = new ScreenMenu( customizationSection.MenuGroup, aliasList[0], aliasList, startLine, false );
								aliasList.Clear();
								bNewSection = false;
							}

							// if the entire line is blank, represent as a blank line
							if ( Util.IsEmpty( mcurrent.pLabel_string ) && Util.IsEmpty( mcurrent.pExec_string ) )
							{
								currScreenMenu.AddBlankLine();
								break;
							}

							MenuMacro m6 = LegacyCreateMenuMacro(currMacroGrp, mcurrent.pLabel_string, mcurrent.pExec_string, mcurrent.pTag_string,
										MacroType.Legacy, LabelId);

							new ScreenMenuItem( currScreenMenu, m6 );
							break;

						case MenuSection.POP_SECTION:
							// A label is required except for separators and end-of-hierarchy
							// items.
							if ( !mcurrent.bSeparator && !mcurrent.bEndHeir )
							{
								if ( mcurrent.pLabel_string == null || mcurrent.pLabel_string.Length == 0 )
								{
									string msg = String.Format( LocalAPIResources.GetString( "CSTW_Conv_Warning" ),
											mcurrent.nFileLine, LocalAPIResources.GetString( "CSTW_Conv_Warning_NoMenuLabel" ) );

									if ( bShowMsgBox )
										messages.Show( msg, LocalAPIResources.GetString( "CSTW_Conv_Warning_Title" ) );
									else
										messages.WriteMessage( msg );

									errorsfound++;
									break;
								}
							}

							// A label starting with "/" carries its mnemonic as the second
							// character. Those two characters are removed, then "&" is placed at
							// the first match in the stripped label.
							// For example "/FFile Find" becomes "&File Find".
							if ( mcurrent.pLabel_string.StartsWith( "/" ) )
							{
								// This index assumes the label holds at least one character
								// after the "/".
								string labelMnemonicChar = mcurrent.pLabel_string[1].ToString();
								mcurrent.pLabel_string = mcurrent.pLabel_string.Remove( 0, 2 );
								// The mnemonic is matched case-insensitively at its first
								// occurrence: mnemonic i in Print gives Pr&int.
								int mnemonicIx = mcurrent.pLabel_string.ToUpper().IndexOf( labelMnemonicChar.ToUpper(), 0 );
								if ( mnemonicIx >= 0 )
									mcurrent.pLabel_string = mcurrent.pLabel_string.Insert( mnemonicIx, "&" );
							}
							else if ( mcurrent.bMnemonic )
							{
								// Setup Mnemonic shortcut
								int mnemonicIx = mcurrent.pLabel_string.ToUpper().IndexOf( char.ToUpper( mcurrent.Mnemonic ) );
								if ( mnemonicIx >= 0 )
									mcurrent.pLabel_string = mcurrent.pLabel_string.Insert( mnemonicIx, "&" );
							}

							// The first item after a POP header is the menu title, and the macro
							// type for the menu's items is parsed from it.
							if ( bNewSection )
							{
								currPopMenu = new PopMenu( mcurrent.pLabel_string, aliasList, mcurrent.pTag_string,
										customizationSection.MenuGroup );
								currType = (MacroType) EnumDescConverter.GetEnumValue( typeof( MacroType ),
										mcurrent.pLabel_string, MacroType.Any );

								aliasList.Clear();
								bNewSection = false;
							}
							else if ( mcurrent.bPopup )
							{
								// A popup item pushes the current menu and opens a submenu that
								// becomes current. The submenu is linked into its parent only when
								// its level closes.
								popStack.Push( currPopMenu );
								// Grayed items get a ~ prefix and checked items a "! " prefix,
								// added to the stored label only.
								if ( mcurrent.bGrayed )
									mcurrent.pLabel_string = mcurrent.pLabel_string.Insert( 0, "~" );

								if ( mcurrent.bChecked )
									mcurrent.pLabel_string = mcurrent.pLabel_string.Insert( 0, "! " );

								currPopMenu = new PopMenu( mcurrent.pLabel_string, null, mcurrent.pTag_string, customizationSection.MenuGroup );
							}
							else
							{
								if ( mcurrent.bSeparator )
									new PopMenuItem( currPopMenu );
								else if ( !Util.IsEmpty( mcurrent.pLabel_string ) )
								{
									string labelUsed = mcurrent.pLabel_string;
									// The macro is named from the display form of the label, taken
									// before the grayed and checked prefixes are added.
									labelUsed = XlateStringRef.GetDisplayName( labelUsed );

									if ( mcurrent.bGrayed )
										mcurrent.pLabel_string = mcurrent.pLabel_string.Insert( 0, "~" );
									if ( mcurrent.bChecked )
										mcurrent.pLabel_string = mcurrent.pLabel_string.Insert( 0, "! " );

									MenuMacro m5 = CreateMenuMacro(currMacroGrp, labelUsed, mcurrent.pExec_string,
												mcurrent.pTag_string, currType, LabelId);

									new PopMenuItem( m5, mcurrent.pLabel_string, currPopMenu, -1 );
								}

								// Only items that end a hierarchy go on to close levels.
								if ( !mcurrent.bEndHeir )
									break;

								// Closes nEnd_count levels: each step links the current submenu to
								// its parent at the end and makes the parent current. For example,
								// a count of 2 closes two levels, and closing stops early when the
								// stack empties.
								for ( int i = 0; i < mcurrent.nEnd_count; ++i )
								{
									if ( popStack.Count <= 0 )
										break;

									PopMenu prevPop = (PopMenu) popStack.Pop();
									if ( prevPop != null )
									{
										new PopMenuRef( currPopMenu, prevPop, -1 );
										currPopMenu = prevPop;
									}
								}
							}
							break;
					}
					break;
			}

			// The too-many-errors message counts the parser's errors plus this token's, and is
			// shown on every call once the limit is reached.
			if ( Parser.ErrorCount() + errorsfound >= Parser.nMaxErrs )
			{
				string msg = LocalAPIResources.GetString( "CSTW_Conv_Failure_TooManyErrors" );
				if ( bShowMsgBox )
					messages.Show( msg, LocalAPIResources.GetString( "CSTW_Conv_FailureTitle" ) );
				else
					messages.WriteMessage( msg );
			}
			return errorsfound;
		}
		#endregion
		#region TerminateAllOpenSubMenus

		/// <summary>
		/// Terminate any open popup sub menu when parsing is done
		/// in the middle of someting.
		/// </summary>
		private void TerminateAllOpenSubMenus()
		{
			// Unwinds the whole stack, linking each open submenu into its parent. Afterwards no
			// menu is current, so later items need a new POP header before they attach.
			if ( currPopMenu == null || popStack == null || popStack.Count == 0 )
				return;

			PopMenu prevPop = (PopMenu) popStack.Pop();

			while ( prevPop != null )
			{
				new PopMenuRef( currPopMenu, prevPop, -1 );
				currPopMenu = prevPop;
				if ( popStack.Count <= 0 )
					break;

				prevPop = (PopMenu) popStack.Pop();
			}
			currPopMenu = null; //Now no Menu is open
		}
		#endregion
		#region GetLabelID

		// extracts a label ID enclosed in XMX_ ... _XMX and removes it from the label
		private string GetLabelID( ref string label )
		{
			string LabelId = null;
			// The first XMX_ start marker and the first _XMX end marker delimit the ID. For
			// MenuXMX_K1_XMX the ID is K1 and the label becomes Menu. With no end marker, null is
			// returned and the label is left unchanged, which ends the caller's loop.
			int IdPosition = label.IndexOf( "XMX_", 0 );
			if ( IdPosition != -1 )
			{
				int IdEnd = label.IndexOf( "_XMX", 0 );
				if ( IdEnd == -1 )
					return null;
				LabelId = label.Substring( IdPosition + 4, IdEnd - (IdPosition + 4) );
				label = label.Remove( IdPosition, IdEnd + 4 - IdPosition );
			}
			return LabelId;
		}


		public PopMenu CreatePopMenu( bool topLevelPop )
		{
			bool foundUniqueName = false;
			String menuName = null;
			String baseName = LocalAPIResources.GetString( "CSTW_DefaultPMName" );

			int number = 1;
			// Takes the first free name counting up from 1: with base1 taken, base2 is used.
			while ( !foundUniqueName )
			{
				menuName = baseName + (number++).ToString();
				foundUniqueName = customizationSection.MenuGroup.PopMenus.IsNameFree( menuName );
			}

			StringCollection aliasList = new StringCollection();

			// Only a top-level menu gets a menu-bar alias and is placed on the host menu bar.
			if ( topLevelPop )
				aliasList.Add( customizationSection.MenuGroup.PopMenus.NextAlias( false ) );

			PopMenu popMenu = new PopMenu( menuName, aliasList, null, customizationSection.MenuGroup );

			if ( popMenu != null )
			{
				if ( topLevelPop && CustomizationSection.HostServices != null )
				{
					// register the new menu group name to the menu bar
					CustomizationSection.HostServices.InsertMenuOnMenuBar( this.getMenuGroupName(), aliasList[0] );
				}
			}

			// Marks the pop menu part modified so the next save writes it.
			customizationSection.MenuGroup.SetModifiedItems( MenuGroup.ItemsCollection.PopMenus );

			return popMenu;
		}

		/// <summary>
		/// create a top level pop menu (shortcut menu)
		/// </summary>
		public PopMenu CreateShortcutMenu()
		{
			bool foundUniqueName = false;
			String menuName = null;
			String baseName = LocalAPIResources.GetString( "CSTW_DefaultSMName" );

			int number = 1;
			while ( !foundUniqueName )
			{
				menuName = baseName + (number++).ToString();
				foundUniqueName = customizationSection.MenuGroup.PopMenus.IsNameFree( menuName );
			}

			StringCollection aliasList = new StringCollection();

			// A shortcut menu always gets an alias from the shortcut series, NextAlias(true).
			aliasList.Add( customizationSection.MenuGroup.PopMenus.NextAlias( true ) );

			PopMenu popMenu = new PopMenu( menuName, aliasList, null, customizationSection.MenuGroup );

			customizationSection.MenuGroup.SetModifiedItems( MenuGroup.ItemsCollection.PopMenus );

			return popMenu;
		}

		/// <summary>
		/// Set the MenuMacro object to be null, this implies the assigned command to this button is empty
		/// </summary>
		public void BlankButtonItem( ButtonItem btn )
		{
			// this sets everything to blank
			btn.MacroID = null;
			// Marking the item modified gets the blanked command into the next save.
			btn.SetIsModified();
		}

		/// <summary>
		/// Set the MenuMacro object to be null, this implies the assigned command to this screen menu item is empty
		/// </summary>
		public void BlankScreenMenuItem( ScreenMenuItem smi )
		{
			smi.MacroID = null;
			smi.SetIsModified();
		}

		/// <summary>
		/// Set the MenuMacro object to be null, this implies the assigned command to this tablet menu item is empty
		/// </summary>
		public void BlankTabletMenuItem( TabletMenuItem tbi )
		{
			// this sets everything to blank
			tbi.MacroID = null;
			tbi.SetIsModified();
		}

		/// <summary>
		/// Set the MenuMacro object to be null, this implies the assigned command to this image menu item is empty
		/// </summary>
		public void BlankImageMenuItem( ImageMenuItem imi )
		{
			// this sets everything to blank
			imi.MacroID = null;
			imi.SetIsModified();
		}

		/// <summary>
		/// The copy goes into the group GetMacroGrp selects, and that group is marked modified.
		/// </summary>
		public MenuMacro CloneMenuMacro( MenuMacro sourceMenuMacro )
		{
			MacroGroup grp = GetMacroGrp();

			MenuMacro mm = new MenuMacro( sourceMenuMacro, grp, false );

			grp.SetIsModified();

			return mm;
		}

		internal void updateMenuMacroUid( string oldUid, string newUid )
		{
			ArrayList mRefs = getListRefMacro( oldUid );

			if ( mRefs != null )
			{
				// The loop runs over a copy of the reference list, so it is unaffected if setting
				// MacroID changes the list.
				IReference[] mrw = new IReference[mRefs.Count];
				mRefs.CopyTo( mrw );

				foreach ( IReference mw in mrw )
				{
					if ( mw != null )
						mw.MacroID = newUid;
				}
			}

			// The macro is moved from the old UID key to the new one in the UID table.
			MenuMacro mamac = (MenuMacro) _CustomizationSection.UIDTable[oldUid];
			_CustomizationSection.UIDTable.Remove( oldUid );
			_CustomizationSection.UIDTable[newUid] = mamac;
		}

		/// <summary>
		/// Renames group references in this CUI's flyouts, macros, image menu items and ribbon tab
		/// references. A recursive call stops after that. A main CUI also renames workspace entries
		/// and then each partial. A partial asks its parent to rename its own references and
		/// re-keys itself in the parent's table.
		/// </summary>
		internal void UpdateMenuGroupName( string oldName, string newName, bool recursiveCall )
		{
			if ( customizationSection.MenuGroup != null ) //should always be non-null
			{
				RenameMenuGroupInFlyouts( oldName, newName );
				RenameMenuGroupInMacros( oldName, newName );
				RenameMenuGroupInImageMenuItem( oldName, newName );
				RenameMenuGroupInWSRibbonTabSourceRef( oldName, newName );

				if ( recursiveCall == true )
					return; // we're the "sub" part, once called, should never come here...
				// Workspace pop menu, toolbar and quick access toolbar entries are renamed only
				// here in the main CUI, comparing the old name case-sensitively.
				if ( ParentCUI == null )
				{
					// we're the parent, but we're calling this function to update references in the
					// partial cuis (if any)
					foreach ( Workspace ws in customizationSection.HeaderSection.Workspaces )
					{
						// Popup
						foreach ( WorkspacePopMenu wsp in ws.WorkspacePopMenus )
						{
							//no elementids for workspacepopmenu
							if ( wsp.MenuGroup == oldName )
							{
								wsp.MenuGroup = newName;
								wsp.SetIsModified();
							}
						}
						// Toolbar
						foreach ( WorkspaceToolbar wst in ws.WorkspaceToolbars )
						{
							if ( wst.MenuGroup == oldName )
							{
								wst.MenuGroup = newName;
								wst.SetIsModified();
							}
						}
						// QAT
						WorkspaceQuickAccessToolbar qat = ws.WorkspaceQuickAccessToolbar;
						if ( qat != null && qat.MenuGroup == oldName )
							qat.MenuGroup = newName;
					}

					// update the partial cuis
					ICollection partialCUIs = getPartialCUIs();
					foreach ( CustWrap part in partialCUIs )
					{
						part.UpdateMenuGroupName( oldName, newName, true );
					}
				}
				else
				{
					ParentCUI.UpdateMenuGroupName( oldName, newName, true );
					// don't forget to update hashtable...
					ParentCUI.mPartialCUIs.Remove( oldName.ToUpper() );
					ParentCUI.mPartialCUIs[newName.ToUpper()] = this;
					// finally mark the Header.cui as modified
					customizationSection.SetHeaderSectionIsModified();
				}
			}
		}

		/// <summary>
		/// Each macro applies the rename itself through RenameMenuGroup.
		/// </summary>
		private void RenameMenuGroupInMacros( string oldName, string newName )
		{
			foreach ( MacroGroup m in customizationSection.MenuGroup.MacroGroups )
			{
				foreach ( MenuMacro mm in m.MenuMacros )
				{
					mm.RenameMenuGroup( oldName, newName );
				}
			}
		}

		private void RenameMenuGroupInFlyouts( string oldName, string newName )
		{
			ToolbarCollection tbc = customizationSection.MenuGroup.Toolbars;

			foreach ( Toolbar tb in tbc )
			{
				foreach ( object obj in tb.ToolbarItems )
				{
					ToolbarFlyout tf = obj as ToolbarFlyout;

					// Flyout groups are compared case-sensitively, and renamed flyouts are marked
					// modified.
					if ( tf != null && tf.MenuGroup == oldName )
					{
						tf.MenuGroup = newName;
						tf.SetIsModified();
					}
				}
			}
		}

		private void RenameMenuGroupInImageMenuItem( string oldName, string newName )
		{
			foreach ( ImageMenu im in customizationSection.MenuGroup.ImageMenus )
			{
				foreach ( ImageMenuItem imi in im.ImageMenuItems )
				{
					// The slide library is compared case-insensitively with the old group name.
					if ( String.Compare( imi.SlideLibrary, oldName, true ) == 0 )
					{
						imi.SlideLibrary = newName;
					}
				}
			}
		}

		private void	RenameMenuGroupInWSRibbonTabSourceRef( string oldName, string newName )
		{
			foreach ( Workspace ws in customizationSection.Workspaces )
			{
				foreach ( WSRibbonTabSourceReference wsTab in ws.WorkspaceRibbonRoot.WorkspaceTabs )
				{
					// Workspace ribbon tab references are compared case-insensitively.
					if ( String.Compare( wsTab.MenuGroup, oldName, true ) == 0 )
					{
						wsTab.MenuGroup = newName;
					}
				}
			}
		}


		#endregion
		#endregion
		#endregion
	}
}
