using System;
using System.CodeDom;
using System.CodeDom.Compiler;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
  public partial class CustomizationSection : ElementBase
  {
    #region save
    /// <summary>
    /// Write the CustomizationSection in memory to the file it was opened from.
    /// </summary>
    /// <returns>
    /// True if successful, False otherwise.
    /// </returns>
    public bool Save()
    {
      return Save(false);
    }

    /// <summary>
    /// Saves the modifications made to the CUIX file or CUIXs referenced by a CUI. You can optionally create
    /// a backup of the original file.
    /// </summary>
    /// <param name="createBackup">
    /// Whether to create a backup of the original CUIX file or not.
    /// </param>
    /// <returns>
    /// True if successful, False otherwise.
    /// </returns>
    public bool Save(bool createBackup)
    {
      if (createBackup)
      {
        // The backup sits next to the file with the extension replaced, so a file ending in .cuix
        // gets a sibling ending in .bak.cuix.
        string fn = System.IO.Path.ChangeExtension(this.CUIFileName, CustomizationSection.EXTENSION_BACKUP);

        try
        {
          if (System.IO.File.Exists(fn))
          {
            // Clearing attributes first lets an old read-only backup be deleted instead of failing
            // with an access error.
            System.IO.File.SetAttributes(fn, FileAttributes.Normal);
            System.IO.File.Delete(fn);
          }

          // With no file on disk yet there is nothing to back up, so the save still goes ahead
          // without a backup.
          if (System.IO.File.Exists(this.CUIFileName))
          {
            System.IO.File.Copy(this.CUIFileName, fn, true);
          }

        }
        catch (System.IO.IOException ex)
        {
          string msg = LocalAPIResources.GetString("MSG_UnableToSaveFileIOError");
          msg = string.Format(msg, System.IO.Path.GetFileName(this.CUIFileName));
          throw new FileSaveException(msg, ex);
        }
        catch (UnauthorizedAccessException ex)
        {
          string msg = string.Empty;
          // The throw sits in finally so a FileSaveException is raised even if building the
          // message fails; msg then stays empty.
          try
          {
            // The message depends on whether the backup file exists at this point, choosing
            // between a write-protected file and missing directory access.
            if (System.IO.File.Exists(fn))
            {
              msg = LocalAPIResources.GetString("MSG_UnableToSaveFileWriteProtected");
              msg = string.Format(msg, System.IO.Path.GetFileName(this.CUIFileName));
            }
            else
            {
              msg = LocalAPIResources.GetString("MSG_UnableToCreateFileDirAccess");
              msg = string.Format(msg, this.CUIFileName);
            }
          }
          finally
          {
            throw new FileSaveException(msg, ex);
          }
        }
      }
      // Modification files are written before the main file, and regardless of whether the main
      // save then succeeds.
      SaveModifications();

      if (mImpl.Save())
      {
        // The original name follows the file only after a successful save; on failure it keeps the
        // earlier value.
        this._originalFilename = CUIFileName;
        return true;
      }
      return false;
    }


    /// <summary>
    /// Saves the CustomizationSection under the file name and path specified.
    /// Updates the object to refer to the file by its new name.
    /// </summary>
    /// <param name="fileName">
    /// The path and name of the file in which to save the CUI. Directory in path must exist 
    /// (CustomizationSection won't create directories that don't already exist).
    /// </param>
    /// <returns>
    /// Returns true on successful completion; returns false otherwise.
    /// </returns>
    public bool SaveAs(string fileName)
    {
      if (mImpl.SaveAs(fileName))
      {
        this._originalFilename = CUIFileName;
        return true;
      }
      return false;
    }

    #endregion save

    #region attributes
    internal void SetHeaderSectionIsModified()
    {
      _headerSectionIsModified = true;
      FireModifiedEvent();
    }

    internal void SetWorkspacesAreModified()
    {
      _workspacesAreModified = true;
      FireModifiedEvent();
    }

    internal void SetMNRRebuildRequired()
    {
      _mnrRebuildRequired = true;
    }

    internal void makeClean()
    {
      // Only makeClean resets these flags; the Set methods only ever set them.
      _headerSectionIsModified = _workspacesAreModified = _mnrRebuildRequired = false;
      MenuGroup.ClearModifiedItems();
    }


    internal void MarkAllPartsModified()
    {
      _headerSectionIsModified = true;
      _workspacesAreModified = true;
      _mnrRebuildRequired = true;
      //
      // setting a modified flag in the CUI for the entire menugroup:
      // this ensures that all of the menu definition is saved.
      //
      Array sets = Enum.GetValues(typeof(MenuGroup.ItemsCollection));
      // Marks every item collection modified, so the next save writes the whole menu definition.
      foreach (MenuGroup.ItemsCollection ms in sets)
      {
        MenuGroup.SetModifiedItems(ms);
      }
    }
    public bool HeaderSectionIsModified
    {
      get
      {
        return _headerSectionIsModified;
      }
    }
    public bool WorkspacesAreModified
    {
      get
      {
        return _workspacesAreModified;
      }
    }
    public bool MNRRebuildRequired
    {
      get
      {
        return _mnrRebuildRequired;
      }
    }
    /// <summary>
    /// Indicates whether any modifications have been made to this customization section
    /// since it was created or last saved, or makeClean( ) was called.
    /// </summary>
    public bool IsModified
    {
      get
      {
        // True if any header, workspace or MNR flag is set, or if the menu group reports any
        // modified item.
        return (_headerSectionIsModified || _workspacesAreModified || _mnrRebuildRequired || MenuGroup.AnyModified);
      }
    }


    /// <summary>
    /// Set read only. Once read only, it cannot be reset.
    /// </summary>
    internal bool ReadOnly_Internal
    {
      get
      {
        return _readOnly;
      }
      set
      {
        // Once true, the value can never go back to false through this setter.
        if (!_readOnly)
        {
          _readOnly = value;
        }
      }
    }
    /// <summary>
    /// <para>
    /// Indicates if the menu definitions in the CustomizationSection are read-only.
    /// </para>
    /// </summary>
    public bool ReadOnly
    {
      get
      {
        return _readOnly;
      }
    }

    public string CUIFileName
    {
      get
      {
        return _fileName;
      }
      set
      {
        _fileName = value;
        _basefileName = System.IO.Path.GetFileNameWithoutExtension(_fileName);
      }
    }

    internal string CUIOriginalFileName
    {
      get
      {
        return _originalFilename;
      }
    }

    /// <summary>
    /// Gets the file name, without extension, of the CUIX file you opened to create this customization section.
    /// </summary>
    public string CUIFileBaseName
    {
      get
      {
        if (_basefileName == null && _fileName != null)
        {
          _basefileName = System.IO.Path.GetFileNameWithoutExtension(_fileName);
        }
        return _basefileName;
      }
    }

    internal static bool IsPopulatingQuickProperties
    {
      get
      {
        return _populatingQuickProperties;
      }
      set
      {
        if (_populatingQuickProperties != value)
        {
          _populatingQuickProperties = value;
        }
      }
    }
    #endregion // dll attributes


    #region API wrapper functions
    /// <summary>
    /// Clones a given menu macro and puts into CUI file.
    /// If a similar menu macro is found in the CUI file, no
    /// macro is cloned and the similar macro is found.
    /// </summary>
    public MenuMacro CloneMenuMacro(MenuMacro sourceMenuMacro, bool useSimilarMacro)
    {
      MenuMacro smmro = null;
      if (sourceMenuMacro != null)
      {
        Macro srcM = sourceMenuMacro.macro;
        Macro destM = null;

        smmro = FindMenuMacro(sourceMenuMacro.ElementID);
        if (smmro != null)
        {
          destM = smmro.macro;
        }

        // The macro with the same ID is reused only when it is not an override and its name and
        // command match without regard to case; otherwise a similar or new macro is looked up.
        if (destM == null || destM.type == MacroType.Overrides || string.Compare(srcM.Name, destM.Name, true) != 0 || string.Compare(srcM.Command, destM.Command, true) != 0)
        {
          smmro = null;

          if (useSimilarMacro)
          {
            smmro = findSimilarMacro(srcM.Name, srcM.Command, srcM.type);
          }

          if (smmro == null)
          {
            // Throws if HostServices is null, since the next lines call it without a check.
            smmro = mImpl.CloneMenuMacro(sourceMenuMacro);
            //
            // Check if cloned from a different menu group.
            // If foreign, check if foreign menu group is loaded. If so, do not fix UIDs.
            // If foreign and not loaded, fix UIDs references.
            //
            ArrayList mgs = HostServices.GetLoadedMenuGroupNames();
            // When the source menu group is not loaded in the host, references in the clone are
            // renamed to this menu group.
            if (!mgs.Contains(srcM.CustomizationSection.MenuGroup.Name))
            {
              smmro.RenameMenuGroup(srcM.CustomizationSection.MenuGroup.Name, this.MenuGroup.Name);
            }
          }
        }
      }
      return smmro;
    }

    /// <summary>
    /// Find a menu macro in the CUI File
    /// </summary>
    /// <param name="macroId"></param>
    /// <returns></returns>
    public MenuMacro FindMenuMacro(string macroId)
    {
      return MenuGroup.MacroGroups.FindMenuMacro(macroId);
    }

    /// <summary>
    /// Find the destination menu macro in the CUI file
    /// that is similar to the source menu macro.
    /// </summary>
    /// <param name="srcName"></param>
    /// <param name="srcCommand"></param>
    /// <param name="srcType"></param>
    /// <returns></returns>
    internal MenuMacro findSimilarMacro(string srcName, string srcCommand, MacroType srcType)
    {
      // Override macros never match, in either direction.
      if (srcType == MacroType.Overrides)
      {
        return null;
      }

      //search for match in macro groups
      if (this.MenuGroup.MacroGroups != null)
      {
        foreach (MacroGroup mg in this.MenuGroup.MacroGroups)
        {
          foreach (MenuMacro mm in mg.MenuMacros)
          {
            Macro destM = mm.macro;

            if (destM.type == MacroType.Overrides)
            {
              continue;
            }

            // A legacy destination can match only a legacy source.
            if (srcType != MacroType.Legacy && destM.type == MacroType.Legacy)
            {
              continue;
            }


            // A null name or command acts as a wildcard; comparisons ignore case, and the first
            // match in group order wins.
            if (srcName != null)
            {
              if (string.Compare(srcName, destM.Name, true) != 0)
              {
                continue;
              }
            }

            if (srcCommand != null)
            {
              if (string.Compare(srcCommand, destM.Command, true) != 0)
              {
                continue;
              }
            }

            return mm;
          }
        }
      }

      return null;
    }

    /// <summary>
    /// Find the destination menu macro in the CUI file
    /// that is similar to the source menu macro.
    /// </summary>
    /// <param name="srcMacro"></param>
    /// <returns></returns>
    internal MenuMacro findSimilarMacro(MenuMacro srcMacro)
    {
      Macro srcM = srcMacro.macro;
      return findSimilarMacro(srcM.Name, srcM.Command, srcM.type);
    }

    internal void UpdateFileVersion()
    {
      FileVersionInternal.SerializedMajorVersion = CUIFileMajorVersion;
      FileVersionInternal.SerializedMinorVersion = CUIFileMinorVersion;
      FileVersionInternal.SerializedIncrementalVersion = CUIFileIncrementalVersion;
    }
    internal bool IsFileVersionCompatible
    {
      get
      {

        // Only the minor version is compared; the major version is not checked.
        return (_fileVersion.MinorVersion <= CUIFileMinorVersion);
      }
    }

    internal override void PostProcess(ElementBase par)
    {
      if (_fileVersion.MinorVersion > CUIFileMinorVersion)
      {
        // Opening a file newer than this format forces read-only so it cannot be saved back in the
        // older format.
        _readOnly = true;
      }
      this.MenuGroup.PostProcess(this);
      if (_header != null)
      {
        this.HeaderSection.PostProcess(this);
      }
    }
    #endregion // API wrapper functions
  }
}
