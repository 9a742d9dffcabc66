/*
 * Keeps one identifier for a ribbon item that names either a menu macro or a ribbon command, plus
 * an internal flag saying which. MacroID and CommandID read and write the same field. Setting
 * MacroID marks the id as a macro and, outside parsing, reports the change to the parent's CUI.
 * Setting CommandID marks it as a command. While a file is being parsed, the kind may stay
 * undetermined until PostProcess checks the id against the section's UID table. The copy and
 * replace paths carry the id over, cloning a macro that belongs to a different customization
 * section.
 */
using System;

namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// <para>Class used for representing a RibbonCommandHolder.</para>
  /// </summary>

  public abstract class RibbonCommandHolder : RibbonItem, IReference
  {
    /// <summary>
    /// Holds both the macro id and the command id; mCommandType decides which of the two it
    /// currently means.
    /// </summary>
    private string msCommandId;
    private HolderCommandType mCommandType;

    /// <summary>
    /// Undetermined covers an empty id and an id set during parsing whose kind is not resolved yet.
    /// </summary>
    internal enum HolderCommandType
    {
      Undetermined,
      Macro,
      RibbonCommand,
    }

    internal RibbonCommandHolder() : base(null)
    {
    }

    public RibbonCommandHolder(CustomizationElement parent) : base(parent)
    {
    }

    // This is not meant to be used outside of API.
    internal HolderCommandType CommandType
    {
      get
      {
        return mCommandType;
      }
      set
      {
        mCommandType = value;
      }
    }

    /// <summary>
    /// <para>Get the MenuMacro pointed to by MenuMacroID.</para>
    /// </summary>
    public MenuMacro MenuMacroReference
    {
      get
      {
        if (CommandType == HolderCommandType.Macro && MenuGroup != null)
        {
          if (MacroID != null && MacroID.Length > 0)
          {
            // Looks the shared id up in the section's UID table and casts the entry to a
            // MenuMacro.
            return (MenuMacro)CustomizationSection.UIDTable[MacroID];
          }
        }
        return null;
      }
    }

    /// <summary>
    /// <para>Gets/sets the MenuMacro ID reference. Cannot be valid at the same time as CommandId.</para>
    /// </summary>
    public string MacroID
    {
      get
      {
        if (CommandType == HolderCommandType.Macro)
        {
          return msCommandId;
        }
        else
        {
          return null;
        }
      }

      set
      {
        if (msCommandId != value)
        {
          string oldId = null;

          // The old id is passed on only if it was a macro id, so a previous command id is never
          // reported to UpdateMacroRef as a macro reference.
          if (CommandType == HolderCommandType.Macro)
          {
            oldId = msCommandId;
          }

          msCommandId = value;
          if (String.IsNullOrEmpty(value))
            CommandType = HolderCommandType.Undetermined;
          else
            CommandType = HolderCommandType.Macro;
          // If there's a parent and it has a CUI file, set the reference.
          if (CustomizationSection.IsParsing == false && Parent != null && Parent.GetCUI() != null)
          {
            Parent.GetCUI().UpdateMacroRef(oldId, msCommandId, this);
          }

          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// <para>Gets/sets  Command Id String. Cannot be valid at the same time as MacroId.  </para>
    /// </summary>
    public string CommandID
    {
      get
      {
        // Returns the id whatever its kind, so a macro id also appears here, unlike in MacroID.
        return msCommandId;
      }

      set
      {
        if (msCommandId != value)
        {
          // An empty value clears the kind. During parsing, a non-empty value leaves the kind
          // unchanged so that PostProcess can resolve it.
          if (String.IsNullOrEmpty(value))
            CommandType = HolderCommandType.Undetermined;
          else if (Autodesk.AutoCAD.Customization.CustomizationSection.IsParsing != true)
          {
            CustomizationSection parentSection = CustomizationSection;

            CommandType = HolderCommandType.RibbonCommand;
          }

          msCommandId = value;
          UpdateRevision();
        }
      }
    }

    private void CopyProperties(RibbonItem source)
    {
      if (source == null)
        return;

      if (!(source is RibbonCommandHolder) && !(source is RibbonButton) &&
          !(source is RibbonCommandButton))
        return;

      if (source is RibbonCommandHolder)
      {
        RibbonCommandHolder rch = source as RibbonCommandHolder;
        if (rch.CommandType == HolderCommandType.Macro)
        {
          // Macros go through CopyFrom(MenuMacro), so one from another section is cloned into this
          // one rather than referenced.
          this.CopyFrom(rch.MenuMacroReference);
        }
        else
        {
          CommandID = rch.CommandID; // rch could be a RibbonButton, which will also work.
          // Set after CommandID because that setter leaves the type unchanged during parsing; this
          // makes the kind match the source's.
          CommandType = rch.CommandType;
        }
      }
      else if (source is RibbonCommandButton)
      {
        RibbonCommandButton rcb = source as RibbonCommandButton;
        this.CopyFrom(rcb.MenuMacroReference);

      }
      else if (source is RibbonButton)
      {
        RibbonButton rb = source as RibbonButton;
        // For a plain RibbonButton, its Id becomes the command id.
        CommandID = rb.Id;
      }
    }

    public override void CopyFrom(RibbonItem source)
    {
      base.CopyFrom(source); 

      this.CopyProperties(source);
    }

    public void CopyFrom(MenuMacro macro)
    {
      if (macro == null)
      {
        return;
      }
      else
      if (macro.CustomizationSection != null && CustomizationSection != null && (macro.CustomizationSection != CustomizationSection))//see if the macro and the button belongs to same CUI else copy
      {
        // If the clone comes back null, the method ends and MacroID keeps its current value.
        MenuMacro clone = CustomizationSection.CloneMenuMacro(macro, true);
        if (clone != null)
        {
          this.MacroID = clone.ElementID;
          return;
        }
      }
      else
      {
        // Used when both items are in the same section, or when either section is null: the
        // macro's own id is referenced directly.
        this.MacroID = macro.ElementID;
      }

    }

    public override void Replace(CustomizationElement element)
    {
      // The base replacement runs before the type check, so base state is already replaced when a
      // wrong type throws.
      base.Replace(element);
      RibbonCommandHolder item = element as RibbonCommandHolder;
      if (item == null)
      {
        throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
      }

      this.CopyProperties(item);
    }


    /// <summary>
    /// <para>PostProcess.</para>
    /// </summary>

    internal override void PostProcess(ElementBase parent)
    {
      base.PostProcess(parent);

      CustomizationSection cs = CustomizationSection;

      bool bMacroGroup = false;
      if (cs != null && cs.MenuGroup != null && cs.MenuGroup.MacroGroups != null)
      {
        bMacroGroup = (cs.MenuGroup.MacroGroups.Count > 0);
      }
      // If the menu group has no macro groups, resolution is skipped and CommandType stays as it
      // was.
      if (!bMacroGroup)
      {
        return;
      }

      if (String.IsNullOrEmpty(msCommandId))
      {
        CommandType = HolderCommandType.Undetermined;
        return;
      }

      // Example: id "X" set while parsing leaves the type Undetermined. If the UID table contains
      // "X", it becomes Macro and is registered. Otherwise it becomes RibbonCommand. An id already
      // marked Macro stays Macro even when it is not found.
      if (CommandType != HolderCommandType.RibbonCommand)
      {
        // is this the macro group (e.g. saved in the middle of CUI parse)
        if (cs != null && cs.UIDTable.Contains(msCommandId))
        {
          CommandType = HolderCommandType.Macro;
          CustomizationReference.AddMacroRef(this);
        }
        else if (CommandType == HolderCommandType.Undetermined)
        {
          CommandType = HolderCommandType.RibbonCommand;
        }
      }
    }

    /// <summary>
    /// <para>Fills the information in the passed PropertyBag.</para>
    /// </summary>

    public override void FillPropertyBag(IPropertyBag bag)
    {
      // Macro properties go into the bag first, followed by the id.
      MenuMacro macro = MenuMacroReference;
      if (macro != null && macro.macro != null)
      {
        macro.macro.addProperties(bag, true, true);
      }

      string item = LocalAPIResources.GetString("NAME_MenuItem");
      string description = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), item);

      bag.AddProperty(this, "CommandID", LocalAPIResources.GetString("PROP_Name_UID"), typeof(string),
        Util.PROP_CAT_Advanced, description, CommandID, true);
    }

    /// <summary>
    /// <para>Sets the IsModified flag.</para>
    /// </summary>

    public override void SetIsModified()
    {
      // Modification is reported only through the parent; an item with no parent records nothing.
      if (Parent != null)
      {
        Parent.SetIsModified();
      }
    }
  }
}
