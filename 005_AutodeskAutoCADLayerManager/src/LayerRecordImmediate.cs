/*
 * Keeps an in-memory copy of a layer table record's properties in cache_ and answers the layer
 * manager's accessors from it, while most accessors defer to the base LayerRecord once realLayer_
 * is set. The cache is filled from the database record opened by id_, or from a data item's
 * property descriptors, whose later PropertyChanged events trigger a resync. Setters pass through
 * SetProperty, which checks property rules, queues a command on a CommandPiper unless SkipSend is
 * set, updates the cache, raises the change event and sends. A record cloned under a new name
 * without an ObjectId is a future layer that lives only in the cache.
 */
using System;
using System.Text;
using System.ComponentModel;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using AcCol = Autodesk.AutoCAD.Colors;
using AcWin = Autodesk.AutoCAD.Windows;

namespace Autodesk.AutoCAD.LayerManager {
  // Summary:
  //     This class represents the immediate In-Memory state of a Layer
  //     Table Record. This class maintains two states: 1) the In-Memory
  //     state of the Layer Table Record that has not yet been added
  //     to the Layer Table and 2) the Layer Table.Record that already exists
  //     in the Layer table 
  internal class LayerRecordImmediate : LayerRecord {
    #region LTRProperty

    // Summary:
    //     This enumerated type defines which properties of a Layer Table Record can be modified
    private enum LTRProperty : int {
      /// <summary>
      /// kIsUsed is read-only: GetProperty builds a status value for it, while SetProperty has no
      /// case for it and throws InvalidOperationException.
      /// </summary>
      kIsUsed,

      /// <summary>
      /// These members up to kIsDependent are layer-wide values that GetProperty reads straight
      /// from the LayerTableRecord; SetProperty accepts only some of them, and kIsOverride and
      /// kIsDependent have no setter path and throw.
      /// </summary>
      kName,
      kIsOn,
      kIsFrozen,
      kIsLocked,
      kColor,
      kLinetypeName,
      kLineWeight,
      kTransparency,
      kPlotStyleName,
      kIsPlottable,
      kViewportVisibilityCurrent,
      kViewportVisibilityDefault,
      kDescription,
      kIsErased,
      kIsReconciled,
      /// <summary>
      /// GetProperty answers kIsOverride with false when neither editingViewportId_ nor the
      /// manager's RealViewportId names a viewport, without opening the record.
      /// </summary>
      kIsOverride,
      kIsDependent,

      /// <summary>
      /// Paired members: each IsOverride flag says whether the value after it is a per-viewport
      /// override. Reading any of them needs an editing or real viewport id, otherwise GetProperty
      /// returns false; SetProperty accepts only the value members and throws without a viewport.
      /// </summary>
      kViewportColorIsOverride,
      kViewportColor,
      kViewportLinetypeNameIsOverride,
      kViewportLinetypeName,
      kViewportLineWeightIsOverride,
      kViewportLineWeight,
      kViewportTransparencyIsOverride,
      kViewportTransparency,
      kViewportPlotStyleNameIsOverride,
      kViewportPlotStyleName
    }
    #endregion

    #region Internal Members
    /// <summary>
    /// Data item whose PropertyChanged events drive resyncs; assigned only by the IDataItem
    /// constructor, so it stays null for the other two constructors, and UnwireEvent needs it set.
    /// </summary>
    INotifyPropertyChanged layerNotify_;
    /// <summary>
    /// When true, SetProperty builds no CommandPiper, so edits change only the cache and raise
    /// change events, and the IsOn setter skips its current-layer-off prompt.
    /// </summary>
    bool skipSend_;
    /// <summary>
    /// Id of the existing record; ObjectId.Null for a future layer, which together with a null
    /// realLayer_ is what IsFuture tests.
    /// </summary>
    ObjectId id_;
    /// <summary>
    /// Database of the source record a future layer was cloned from; set only by the cloning
    /// constructor and read by Database only while IsFuture holds.
    /// </summary>
    Database newLayerDb_;
    /// <summary>
    /// Property values served by the getters whenever realLayer_ is null; viewport entries mirror
    /// the layer-wide values when no override applies.
    /// </summary>
    CachedLayer cache_;
    #endregion

    #region Constructors

    // Summary:
    //     This constructor is for the Layer Table Record that exists in the Layer Table
    //
    //  Parameters:
    //    ltr - An 'IDataItem' that resides in a LayerView
    //    mgr - The LayerViewManger that owns this Layer Table Record
    //
    public LayerRecordImmediate(AcWin.Data.IDataItem ltr, LayerViewManager mgr) : base(mgr) {
      id_ = ltr.ObjectId;
      realLayer_ = null;
      cache_ = new CachedLayer();
      // The cache is filled before the PropertyChanged handler is attached below; the sort check
      // inside this sync reads current values through this record's own getters.
      SynchCachedProperties((ICustomTypeDescriptor)ltr);

      // Later drawing-side changes to the same item reach LayerRecordImmediate_PropertyChanged,
      // which resyncs the cache from the sender.
      layerNotify_ = (INotifyPropertyChanged)ltr;
      layerNotify_.PropertyChanged += new PropertyChangedEventHandler(LayerRecordImmediate_PropertyChanged);
      skipSend_ = false;
    }

    // Summary:
    //     This constructor is for the Layer Table Record that exists in the Layer Table
    //
    //  Parameters:
    //    id - The ObjectID of the Layer that already exists in the Layer Table
    //    mgr - The LayerViewManger that owns this Layer Table Record
    //
    public LayerRecordImmediate(ObjectId id, LayerViewManager mgr) : base(mgr) {
      id_ = id;
      realLayer_ = null;
      cache_ = new CachedLayer();
      // Reads the record by opening id_, directly or through the top transaction; this constructor
      // subscribes to no events, so the cache stays as read here until SynchCachedProperties is
      // called again.
      SynchCachedProperties();
      skipSend_ = false;
    }

    // Summary:
    //     This constructor is for New Layer Table Records that do not yet exist in the Layer Table
    //
    //  Parameters:
    //    ltr - This is the Layer Table Record that will be cloned to create the new Record
    //    mgr - The LayerViewManager that owns this Layer Table Record
    //    layerName - The name of the new Layer Table Record
    public LayerRecordImmediate(LayerRecord ltr, LayerViewManager mgr, String layerName) : base(mgr) {
      // No ObjectId and no realLayer_, so IsFuture is true and every getter answers from the
      // cloned cache; Database falls back to newLayerDb_, and skipSend_ keeps its default false.
      realLayer_ = null;
      id_ = ObjectId.Null;
      cache_ = new CachedLayer(ltr);
      // Only the name differs from the source record; all other properties come from the
      // CachedLayer built from ltr.
      cache_.Name = layerName;
      newLayerDb_ = ltr.Database;
    }
    #endregion

    #region Properties
    // Summary:
    //     If true, then the Layer Table Record is new, but does not exist in the Layer Table
    public bool IsFuture {
      get {
        // True while neither realLayer_ nor id_ identifies a record, as after the cloning
        // constructor.
        return ((null == realLayer_) && id_.IsNull);
      }
    }

    // Summary:
    //     Get/set the flag that determines if PropertyChanged events are
    //      send. The default setting is false.
    public bool SkipSend {
      get {
        return skipSend_;
      }
      set {
        skipSend_ = value;
      }
    }

    // Summary:
    //     Get the ObjectID of the Layer Table Record
    public override ObjectId ObjectId {
      get {
        // Prefers the base id once realLayer_ is attached; otherwise id_, which is ObjectId.Null
        // for a future layer.
        if (null != realLayer_) {
          return base.ObjectId;
        }
        return id_;
      }
    }

    // Summary:
    //     If true, then the Layer Table Record is being used by another Table Record
    // Returns:
    //     true, this Layer Table Record is being used by another Table Record
    public override bool IsDependent {
      get {
        if (null != realLayer_) {
          return base.IsDependent;
        }
        // Without realLayer_ the value comes from the last sync; a future layer carries whatever
        // CachedLayer copied from its source.
        return (cache_.IsDependent);
      }
    }

    // Summary:
    //     Get the database that owns this Layer Table Record
    public override Database Database {
      get {
        // Order matters: realLayer_ first, then the stored source database for a future layer,
        // whose null id_ has no database, then the database owning id_.
        if (null != realLayer_) {
          return base.Database;
        }
        if (IsFuture) {
          return newLayerDb_;
        }
        return id_.Database;
      }
    }

    // Summary:
    //     Get the In-Memory Viewport LayerViewportProperties that is being edited
    public override LayerViewportProperties EditingViewportProperties {
      get {
        if (null != realLayer_) {
          return base.EditingViewportProperties;
        }
        // Without a real LayerTableRecord there is no viewport properties object to edit, so
        // callers get null.
        return null;
      }
    }
    #endregion

    #region Accessor Properties
    // Summary:
    //     If true, then the Layer Table Record is being used by an AcDbEntity in the
    //      database
    // Returns:
    //     A boolean that represents the state of the IsUsed property of this
    //      Layer Table Record

    public override Object IsUsed {
      get {
        if (null != realLayer_) {
          return base.IsUsed;
        }
        // A future layer has no drawing usage to query, so its status comes from manager state
        // alone. Example: not current, ShowLayerUsage on and no override gives kNull; with
        // ShowLayerUsage off it gives kUsed, or kVPUsed when IsOverride is true.
        if (IsFuture) {
          AbstractRecord.StatusType status = AbstractRecord.StatusType.kUsed;
          if (mgr_.CurrentLayer == this) {
            status = (IsOverride) ? AbstractRecord.StatusType.kUsedCurrentOverride : AbstractRecord.StatusType.kUsedCurrent;
          }
          else if (mgr_.ShowLayerUsage) {
            if (IsOverride) {
              status = AbstractRecord.StatusType.kVPUnused;
            }
            else {
              status = AbstractRecord.StatusType.kNull;
            }
          }
          else {
            if (IsOverride) {
              status = AbstractRecord.StatusType.kVPUsed;
            }
            else {
              status = AbstractRecord.StatusType.kUsed;
            }
          }
          return (status);
        }
        // Existing records compute the status by opening the record in GetProperty, which returns
        // boxed false instead of a status if the id is erased or cannot be opened.
        return (GetProperty(LTRProperty.kIsUsed));
      }
      set {
        // The usage status is derived from the drawing and manager state and is never assigned.
        throw new System.InvalidOperationException();
      }
    }

    // Summary:
    //     Get/Set the name of the Layer Table Record
    // Returns:
    //     A string that represents the name of the Layer
    public override Object Name {
      get {
        if (null != realLayer_) {
          return base.Name;
        }
        return (((string)(cache_.Name)).Clone());
      }
      set {
        if (null != realLayer_) {
          base.Name = value;
          return;
        }
        // SetProperty sends a rename only when the new name differs from the cached one under a
        // case-sensitive compare.
        SetProperty(LTRProperty.kName, value);
        // The count rises after SetProperty returns, whether or not the name actually changed; if
        // SetProperty throws, it does not rise.
        PiperCub.LayerCount++;
      }
    }

    // Summary:
    //     Get/Set the isOn property
    // Exceptions:
    //     Throws CurrentLayerOffAbortedException if the IsOn property
    //      is set to false but the Layer is current
    public override Object IsOn {
      get {
        if (null != realLayer_) {
          return base.IsOn;
        }
        return (cache_.IsOn);
      }
      set {
        if (null != realLayer_) {
          base.IsOn = value;
          return;
        }
        // The conditions short-circuit, so the message box appears only when switching the current
        // layer off with sends enabled; a Yes answer aborts by throwing before the cache or
        // drawing is touched.
        if (((bool)value == false) && (this == mgr_.CurrentLayer) && (!skipSend_) &&
          (System.Windows.Forms.DialogResult.Yes == mgr_.ShowMessage(LayerViewManager.LayerMessageType.kCurrentLayerOff))) {
          throw new CurrentLayerOffAbortedException(value);
        }
        SetProperty(LTRProperty.kIsOn, value);
      }
    }

    // Summary:
    //     Get/Set the IsFrozen property
    public override Object IsFrozen {
      get {
        if (null != realLayer_) {
          return base.IsFrozen;
        }
        return (cache_.IsFrozen);
      }
      set {
        if (null != realLayer_) {
          base.IsFrozen = value;
          return;
        }
        // SetProperty refuses to freeze the current layer and throws CurrentLayerFreezeException
        // instead.
        SetProperty(LTRProperty.kIsFrozen, value);
      }
    }

    // Summary:
    //     Get/Set the isLocked property
    public override Object IsLocked {
      get {
        if (null != realLayer_) {
          return base.IsLocked;
        }
        return (cache_.IsLocked);
      }
      set {
        if (null != realLayer_) {
          base.IsLocked = value;
          return;
        }
        SetProperty(LTRProperty.kIsLocked, value);
      }
    }

    // Summary:
    //     Get/Set the Color property
    // Returns:
    //     A Color object that represents the color of the layer
    public override Object Color {
      get {
        if (null != realLayer_) {
          return base.Color;
        }
        return (cache_.Color);
      }
      set {
        if (null != realLayer_) {
          base.Color = value;
          return;
        }
        // Unlike other setters, the cached color changes only if the piper reports that LayerColor
        // succeeded, or when SkipSend leaves no piper at all.
        SetProperty(LTRProperty.kColor, value);
        PiperCub.LayerCount--;
      }
    }

    // Summary:
    //     Get/Set the LinetypeName property
    public override Object LinetypeName {
      get {
        if (null != realLayer_) {
          return base.LinetypeName;
        }
        return (((string)cache_.LinetypeName).Clone());
      }
      set {
        if (null != realLayer_) {
          base.LinetypeName = value;
          return;
        }
        SetProperty(LTRProperty.kLinetypeName, value);
      }
    }

    // Summary:
    //     Get/Set the LineWeight property
    // Returns:
    //     A LineWeight value that represents the lineweight of the layer
    public override Object LineWeight {
      get {
        if (null != realLayer_) {
          return base.LineWeight;
        }
        return (cache_.LineWeight);
      }
      set {
        if (null != realLayer_) {
          base.LineWeight = value;
          return;
        }
        SetProperty(LTRProperty.kLineWeight, value);
      }
    }

    // Summary:
    //     Get/Set the Transparency property
    // Returns:
    //     A string that represents the transparency of the Layer
    public override Object Transparency {
      get {
        if (null != realLayer_) {
          return base.Transparency;
        }
        // Holds the percentage string computed at sync time, not a Transparency object;
        // SynchCachedProperties shows the conversion.
        return (cache_.Transparency);
      }
      set {
        if (null != realLayer_) {
          base.Transparency = value;
          return;
        }
        // The value must convert with Convert.ToInt64 to a number from 0 to 90; anything else is
        // dropped by SetProperty, leaving the cache and drawing unchanged.
        SetProperty(LTRProperty.kTransparency, value);
      }
    }

    // Summary:
    //     Get/Set the PlotStyleName property
    public override Object PlotStyleName {
      get {
        if (null != realLayer_) {
          return base.PlotStyleName;
        }
        return (((string)cache_.PlotStyleName).Clone());
      }
      set {
        if (null != realLayer_) {
          base.PlotStyleName = value;
          return;
        }
        SetProperty(LTRProperty.kPlotStyleName, value);
      }
    }

    // Summary:
    //     Get/Set the IsPlottable property
    // Returns:
    //     A boolean that represents the state of the IsPlottable property of the Layer
    public override Object IsPlottable {
      get {
        if (null != realLayer_) {
          return base.IsPlottable;
        }
        return (cache_.IsPlottable);
      }
      set {
        if (null != realLayer_) {
          base.IsPlottable = value;
          return;
        }
        SetProperty(LTRProperty.kIsPlottable, value);
      }
    }

    // Summary:
    //     Get/Set the current viewport IsFrozen property
    public override Object ViewportVisibilityCurrent {
      get {
        if (null != realLayer_) {
          return base.ViewportVisibilityCurrent;
        }
        return (cache_.ViewportVisibilityCurrent);
      }
      set {
        if (null != realLayer_) {
          base.ViewportVisibilityCurrent = value;
          return;
        }
        // Sent as a VplayerFrozen command for the layer, which differs from the layer-wide freeze
        // used by IsFrozen.
        SetProperty(LTRProperty.kViewportVisibilityCurrent, value);
      }
    }

    // Summary:
    //     Get/Set the Default Layer Viewport Visibility
    public override Object ViewportVisibilityDefault {
      get {
        if (null != realLayer_) {
          return base.ViewportVisibilityDefault;
        }
        return (cache_.ViewportVisibilityDefault);
      }
      set {
        if (null != realLayer_) {
          base.ViewportVisibilityDefault = value;
          return;
        }
        SetProperty(LTRProperty.kViewportVisibilityDefault, value);
      }
    }

    // Summary:
    //     Get/Set the viewport ColorOverride property
    public override bool ViewportColorIsOverride {
      get {
        if (null != realLayer_) {
          return base.ViewportColorIsOverride;
        }
        return (cache_.ViewportColorIsOverride);
      }
      set {
        if (null != realLayer_) {
          base.ViewportColorIsOverride = value;
          return;
        }
        if (value) {
          SetProperty(LTRProperty.kViewportColorIsOverride, value);
        }
        else {
          // Clearing is handled locally: the flag drops and the viewport color falls back to the
          // layer color, with no command sent and no change event raised.
          cache_.ViewportColorIsOverride = false;
          cache_.ViewportColor = cache_.Color;
        }
      }
    }

    // Summary:
    //     Get/Set the viewport In-Memory ColorOverride property
    public override Object ViewportColor {
      get {
        if (null != realLayer_) {
          return base.ViewportColor;
        }
        return (cache_.ViewportColor);
      }
      set {
        if (null != realLayer_) {
          base.ViewportColor = value;
          return;
        }
        // Storing a viewport color also sets ViewportColorIsOverride and IsOverride in the cache;
        // SetProperty throws if no editing or real viewport id is available.
        SetProperty(LTRProperty.kViewportColor, value);
        PiperCub.LayerCount--;
      }
    }

    // Summary:
    //     Get/Set the viewport LinetypeNameOverride property
    public override bool ViewportLinetypeNameIsOverride {
      get {
        if (null != realLayer_) {
          return base.ViewportLinetypeNameIsOverride;
        }
        return (cache_.ViewportLinetypeNameIsOverride);
      }
      set {
        if (null != realLayer_) {
          base.ViewportLinetypeNameIsOverride = value;
          return;
        }
        if (value) {
          SetProperty(LTRProperty.kViewportLinetypeNameIsOverride, value);
        }
        else {
          // Clearing locally resets the viewport linetype to the layer linetype name, again
          // without a command or change event.
          cache_.ViewportLinetypeNameIsOverride = false;
          cache_.ViewportLinetypeName = ((string)cache_.LinetypeName).Clone();
        }
      }
    }

    // Summary:
    //     Get/Set the viewport In-Memory LinetypeNameOverride property
    public override Object ViewportLinetypeName {
      get {
        if (null != realLayer_) {
          return base.ViewportLinetypeName;
        }
        return (cache_.ViewportLinetypeName);
      }
      set {
        if (null != realLayer_) {
          base.ViewportLinetypeName = value;
          return;
        }
        // Marks the linetype override and the layer override in the cache when accepted; needs an
        // editing or real viewport id.
        SetProperty(LTRProperty.kViewportLinetypeName, value);
      }
    }

    // Summary:
    //     Get/Set the viewport LayerLineWeightIsOverride property
    public override bool ViewportLineWeightIsOverride {
      get {
        if (null != realLayer_) {
          return base.ViewportLineWeightIsOverride;
        }
        return (cache_.ViewportLineWeightIsOverride);
      }
      set {
        if (null != realLayer_) {
          base.ViewportLineWeightIsOverride = value;
          return;
        }
        if (value) {
          SetProperty(LTRProperty.kViewportLineWeightIsOverride, value);
        }
        else {
          // Clearing locally copies the layer lineweight into the viewport lineweight without
          // sending a command.
          cache_.ViewportLineWeightIsOverride = false;
          cache_.ViewportLineWeight = cache_.LineWeight;
        }
      }
    }

    // Summary:
    //     Get/Set the viewport In-Memory LineWeightOverride property
    public override Object ViewportLineWeight {
      get {
        if (null != realLayer_) {
          return base.ViewportLineWeight;
        }
        return (cache_.ViewportLineWeight);
      }
      set {
        if (null != realLayer_) {
          base.ViewportLineWeight = value;
          return;
        }
        SetProperty(LTRProperty.kViewportLineWeight, value);
      }
    }

    // Summary:
    //     Get/Set the viewport TransparencyOverride property
    public override bool ViewportTransparencyIsOverride {
      get {
        if (null != realLayer_) {
          return base.ViewportTransparencyIsOverride;
        }
        return (cache_.ViewportTransparencyIsOverride);
      }
      set {
        if (null != realLayer_) {
          base.ViewportTransparencyIsOverride = value;
          return;
        }
        if (value) {
          SetProperty(LTRProperty.kViewportTransparencyIsOverride, value);
        }
        else {
          // Clearing locally copies the layer transparency percentage string into the viewport
          // transparency.
          cache_.ViewportTransparencyIsOverride = false;
          cache_.ViewportTransparency = cache_.Transparency;
        }
      }
    }

    // Summary:
    //     Get/Set the viewport In-Memory TransparencyOverride property
    public override Object ViewportTransparency {
      get {
        if (null != realLayer_) {
          return base.ViewportTransparency;
        }
        return (cache_.ViewportTransparency);
      }
      set {
        if (null != realLayer_) {
          base.ViewportTransparency = value;
          return;
        }
        // Uses the same 0 to 90 acceptance rule as layer transparency before anything is sent or
        // cached.
        SetProperty(LTRProperty.kViewportTransparency, value);
      }
    }

    // Summary:
    //     Get/Set the viewport PlotStyleNameOverride property
    public override bool ViewportPlotStyleNameIsOverride {
      get {
        if (null != realLayer_) {
          return base.ViewportPlotStyleNameIsOverride;
        }
        return (cache_.ViewportPlotStyleNameIsOverride);
      }
      set {
        if (null != realLayer_) {
          base.ViewportPlotStyleNameIsOverride = value;
          return;
        }
        if (value) {
          SetProperty(LTRProperty.kViewportPlotStyleNameIsOverride, value);
        }
        else {
          // Clearing locally restores the layer plot style name as the viewport plot style name.
          cache_.ViewportPlotStyleNameIsOverride = false;
          cache_.ViewportPlotStyleName = ((string)cache_.PlotStyleName).Clone();
        }
      }
    }

    // Summary:
    //     Get/Set the viewport In-Memory PlotStyleNameOverride property
    public override Object ViewportPlotStyleName {
      get {
        if (null != realLayer_) {
          return (base.ViewportPlotStyleName);
        }
        return (cache_.ViewportPlotStyleName);
      }
      set {
        if (null != realLayer_) {
          base.ViewportPlotStyleName = value;
          return;
        }
        SetProperty(LTRProperty.kViewportPlotStyleName, value);
      }
    }

    // Summary:
    //     Get/Set the Description property
    public override Object Description {
      get {
        // Applies even when realLayer_ is set: a non-blank cached description wins, and only a
        // null, empty or whitespace-only one falls back to base.Description. Example: a cached "
        // " trims to length 0, so the base value is returned.
        string desc = (string)(cache_.Description);
        if ((null != desc) && (desc.Trim().Length > 0)) {
          return (desc);
        }
        return base.Description;
      }
      set {
        if (null != realLayer_) {
          base.Description = value;
          return;
        }
        SetProperty(LTRProperty.kDescription, value);
      }
    }

    // Summary:
    //     If true, then this Layer Table Record can be deleted from the Layer Table
    public override bool AllowErase {
      get {
        if (null != realLayer_) {
          return base.AllowErase;
        }
        // A future layer exists only in memory, so erasing it is always allowed.
        if (IsFuture) {
          return true;
        }
        bool allowErase = true;
        LayerTableRecord layerRecord = null;
        Database userRecordDb = null;
        Transaction topTrans = null;

        if (null == realLayer_) {
          userRecordDb = id_.Database;
          if (userRecordDb != null) {
            topTrans = userRecordDb.TransactionManager.TopTransaction;
          }
          // Opens the record read-only through the top transaction when one is active, else by
          // direct Open; any AutoCAD exception while opening means erasure is refused.
          try {
            if (topTrans == null) {
              layerRecord = (LayerTableRecord)id_.Open(OpenMode.ForRead);
            }
            else {
              layerRecord = topTrans.GetObject(id_, OpenMode.ForRead) as LayerTableRecord;
            }
          }
          catch (Autodesk.AutoCAD.Runtime.Exception) {
            return false;
          }
        }
        else {
          userRecordDb = realLayer_.Database;
          layerRecord = realLayer_;
        }
        if (layerRecord != null) {
          // Erasure is refused for a used or dependent layer, the manager's current layer, and the
          // drawing's layer 0 and Defpoints layers located through SymbolUtilityServices.
          if (layerRecord.IsUsed
              || layerRecord.IsDependent
              || mgr_.CurrentLayer.ObjectId == layerRecord.ObjectId
              || SymbolUtilityServices.GetLayerZeroId(userRecordDb) == layerRecord.ObjectId
              || SymbolUtilityServices.GetLayerDefpointsId(userRecordDb) == layerRecord.ObjectId) {
            allowErase = false;
          }
          // Only a record opened with Open is closed here; one fetched from the top transaction is
          // left to that transaction.
          if ((null == realLayer_) && (topTrans == null)) {
            layerRecord.Close();
          }
        }
        return allowErase;
      }
    }

    // Summary:
    //     If true, then this Layer Table Record is going to be deleted from the Layer Table
    public override bool IsErased {
      get {
        if (null != realLayer_) {
          return base.IsErased;
        }
        // A future layer is never reported as erased.
        if (IsFuture) {
          return false;
        }
        return (cache_.IsErased);
      }
      set {
        if (null != realLayer_) {
          base.IsErased = value;
          return;
        }
        // SetProperty throws InvalidOperationException when AllowErase is false; setting false
        // passes that check but changes nothing in the cache.
        SetProperty(LTRProperty.kIsErased, value);
      }
    }

    // Summary:
    //     If true, then this Layer Table Record needs to be recreated
    public override bool IsReconciled {
      get {
        if (null != realLayer_) {
          return base.IsReconciled;
        }
        return (cache_.IsReconciled);
      }
      set {
        if (null != realLayer_) {
          base.IsReconciled = value;
          return;
        }
        // Only true is accepted; SetProperty throws InvalidOperationException for false before any
        // piper is built.
        SetProperty(LTRProperty.kIsReconciled, value);
      }
    }

    // Summary:
    //     If true, then this Layer Table Record is being used by an AcDbEntity and has an Override
    //      for this Layer
    public override bool IsOverride {
      get {
        if (null != realLayer_) {
          return base.IsOverride;
        }
        return (cache_.IsOverride);
      }
      set {
        if (null != realLayer_) {
          // With a real record attached the assignment is ignored and the base value stays in
          // force.
          return;
        }
        // Written straight to the cache, with no command and no change event.
        cache_.IsOverride = value;
      }
    }

    #endregion //Accessor Properties

    #region Public Member Functions
    // Summary:
    //     This method synchs the In-Memory LayerRecord state with the Layer Table
    public void SynchCachedProperties() {
      LayerTableRecord rec = null;
      Transaction topTrans = null;
      // Opens the record read-only, through the top transaction when one is active so its lifetime
      // follows that transaction, otherwise with Open; a null result from the transaction lookup
      // leaves the cache untouched.
      if (null == realLayer_) {
        if (id_.Database != null) {
          topTrans = id_.Database.TransactionManager.TopTransaction;
        }
        if (topTrans == null) {
          rec = (LayerTableRecord)id_.Open(OpenMode.ForRead);
        }
        else {
          rec = topTrans.GetObject(id_, OpenMode.ForRead) as LayerTableRecord;
        }
        if (null == rec) {
          return;
        }
      }
      else {
        rec = realLayer_;
      }
      // Layer-wide values are copied first because the viewport fallbacks further down read
      // cache_.Color, cache_.LinetypeName and the LineWeight and Transparency getters, which
      // return these cached values while realLayer_ is null.
      cache_.Name = (string)rec.Name.Clone();
      cache_.IsOn = (object)(!rec.IsOff);
      cache_.IsFrozen = (object)(rec.IsFrozen);
      cache_.IsLocked = (object)(rec.IsLocked);
      cache_.Color = rec.Color;
      // The linetype is stored by name, resolved through the manager's LinetypeCache from the
      // record's linetype ObjectId.
      cache_.LinetypeName = (string)(mgr_.LinetypeCache.MapObjectIdToName(rec.LinetypeObjectId));
      cache_.LineWeight = (object)(rec.LineWeight);
      int alpha = 0;
      // Converts alpha to a percentage with integer division: alpha 255 gives 0, alpha 127 gives
      // (128*100)/255 = 50, alpha 0 gives 100. A transparency not set by alpha is stored as 0.
      if (rec.Transparency.IsByAlpha) {
        alpha = ((255 - rec.Transparency.Alpha) * 100) / 255;
      }
      string str = Convert.ToString(alpha);
      cache_.Transparency = str;
      cache_.PlotStyleName = (string)rec.PlotStyleName.Clone();
      cache_.IsPlottable = (object)rec.IsPlottable;
      cache_.ViewportVisibilityCurrent = (object)(mgr_.ViewportManager.IsLayerFrozen_NoTransaction(rec));
      cache_.ViewportVisibilityDefault = (object)(rec.ViewportVisibilityDefault);
      cache_.Description = (string)rec.Description.Clone();
      cache_.IsErased = rec.IsErased;
      cache_.IsReconciled = rec.IsReconciled;

      // Overrides are read for the viewport being edited, falling back to the manager's
      // RealViewportId; with neither, every override flag is cleared and the viewport values keep
      // whatever they held before.
      ObjectId realVpId = editingViewportId_;
      if (realVpId.IsNull) {
        realVpId = mgr_.ViewportManager.RealViewportId;
      }
      if (realVpId.IsNull) {
        cache_.IsOverride = false;
        cache_.ViewportColorIsOverride = false;
        cache_.ViewportLinetypeNameIsOverride = false;
        cache_.ViewportLineWeightIsOverride = false;
        cache_.ViewportTransparencyIsOverride = false;
        cache_.ViewportPlotStyleNameIsOverride = false;
      }
      else {
        cache_.IsOverride = rec.HasViewportOverrides(realVpId);
        LayerViewportProperties vpOverrides = rec.GetViewportOverrides(realVpId);

        cache_.ViewportColorIsOverride = vpOverrides.IsColorOverridden;
        // Without an override the viewport color mirrors the layer color just cached.
        if (cache_.ViewportColorIsOverride) {
          cache_.ViewportColor = vpOverrides.Color;
        }
        else {
          cache_.ViewportColor = cache_.Color;
        }
        cache_.ViewportLinetypeNameIsOverride = vpOverrides.IsLinetypeOverridden;
        if (cache_.ViewportLinetypeNameIsOverride) {
          // Opens the override linetype the same way as the layer record; if the lookup yields
          // null, the previous ViewportLinetypeName stays in the cache.
          LinetypeTableRecord ltr = null;
          if (topTrans == null) {
            ltr = (LinetypeTableRecord)vpOverrides.LinetypeObjectId.Open(OpenMode.ForRead);
          }
          else {
            ltr = topTrans.GetObject(vpOverrides.LinetypeObjectId, OpenMode.ForRead) as LinetypeTableRecord;
          }
          if (null != ltr) {
            cache_.ViewportLinetypeName = ltr.Name.Clone();
            if (topTrans == null) {
              ltr.Close();
            }
          }
        }
        else {
          cache_.ViewportLinetypeName = ((string)cache_.LinetypeName).Clone();
        }

        cache_.ViewportLineWeightIsOverride = vpOverrides.IsLineWeightOverridden;
        if (cache_.ViewportLineWeightIsOverride) {
          cache_.ViewportLineWeight = (object)vpOverrides.LineWeight;
        }
        else {
          cache_.ViewportLineWeight = LineWeight;
        }

        cache_.ViewportTransparencyIsOverride = vpOverrides.IsTransparencyOverridden;
        if (cache_.ViewportTransparencyIsOverride) {
          alpha = 0;
          if (vpOverrides.Transparency.IsByAlpha) {
            // Same alpha-to-percent conversion as above; for example alpha 25 gives (230*100)/255
            // = 90.
            alpha = ((255 - vpOverrides.Transparency.Alpha) * 100) / 255;
          }
          str = Convert.ToString(alpha);
          cache_.ViewportTransparency = str;
        }
        else {
          cache_.ViewportTransparency = Transparency;
        }
        cache_.ViewportPlotStyleNameIsOverride = vpOverrides.IsPlotStyleOverridden;
        // The plot style name is taken from the override object whether or not
        // IsPlotStyleOverridden is set.
        cache_.ViewportPlotStyleName = vpOverrides.PlotStyleName.Clone();
      }
      cache_.IsDependent = rec.IsDependent;
      // Closes only what Open returned; realLayer_ and transaction-owned records stay open.
      if (null == realLayer_ && (null == topTrans)) {
        rec.Close();
      }
    }

    /// <summary>
    /// Refreshes the cache from a data item's property descriptors instead of opening the record.
    /// It first decides whether the view needs re-sorting by comparing the sort column's current
    /// value, read through this record's getters, with the incoming value; only then does it
    /// overwrite the cache, so the comparison sees old against new.
    /// </summary>
    public void SynchCachedProperties(ICustomTypeDescriptor ltr) {
      PropertyDescriptorCollection props = ltr.GetProperties();
      // The linetype is exposed as a nested descriptor object; its Name feeds the sort check and
      // its IDataItem ObjectId feeds the LinetypeCache lookup below.
      ICustomTypeDescriptor iLinetype = (ICustomTypeDescriptor)props["LinetypeObjectId"].GetValue(ltr);

      System.ComponentModel.PropertyDescriptor sortProperty = mgr_.SortProperty;
      string currVal, newVal, propName;

      // The comparison is skipped when there is no current view, when a sort is already pending,
      // when no sort column is set, or while cache_.Name holds DBNull.Value.
      if (mgr_.CurrentView != null && !mgr_.CurrentView.NeedSort) {
        if (sortProperty != null) {
          if (cache_.Name != System.DBNull.Value) {
            currVal = sortProperty.GetValue(this).ToString();
            newVal = null;
            propName = sortProperty.DisplayName;
            // Switches on the column's DisplayName: columns whose data item property has a
            // different name or shape are mapped by hand, and the rest fall to the default case,
            // which reads the descriptor of the same name.
            switch (propName) {
              case "IsOn":
                // The data item exposes IsOff, so the value is inverted to match the IsOn column.
                newVal = (!((bool)(props["IsOff"].GetValue(ltr)))).ToString();
                break;
              case "LinetypeName":
                newVal = ((ICustomTypeDescriptor)(iLinetype)).GetProperties()["Name"].GetValue(iLinetype).ToString();
                break;
              case "ViewportColor":
                // Viewport columns start from the layer-wide value and take the override only when
                // the matching Has...Override flag is true, mirroring how the cache stores them.
                newVal = cache_.Color.ToString();
                if ((bool)props["HasColorOverride"].GetValue(ltr)) {
                  newVal = props["ColorOverride"].GetValue(ltr).ToString();
                }
                break;
              case "ViewportLinetypeName":
                newVal = cache_.LinetypeName.ToString();
                if ((bool)props["HasLinetypeObjectIdOverride"].GetValue(ltr)) {
                  ObjectId objId = (ObjectId)props["LinetypeObjectIdOverride"].GetValue(ltr);
                  newVal = (string)mgr_.LinetypeCache.MapObjectIdToName(objId);
                }
                break;
              case "ViewportLineWeight":
                newVal = LineWeight.ToString();
                if ((bool)props["HasLineWeightOverride"].GetValue(ltr)) {
                  newVal = props["LineWeightOverride"].GetValue(ltr).ToString();
                }
                break;
              case "ViewportTransparency":
                newVal = Transparency.ToString();
                if ((bool)props["HasTransparencyOverride"].GetValue(ltr)) {
                  newVal = props["TransparencyOverride"].GetValue(ltr).ToString();
                }
                break;
              case "ViewportPlotStyleName":
                newVal = props["PlotStyleNameOverride"].GetValue(ltr).ToString();
                break;
              case "ViewportVisibilityCurrent":
                // This is an expensive property to fetch. Since it cannot be sorted on until
                // it is viewable, there is no reason to.
                break;
              default:
                newVal = props[propName].GetValue(ltr).ToString();
                break;
            }
            // Plain comparison of the two strings; for example currVal "True" against newVal
            // "False" on the IsOn column sets NeedSort.
            if (currVal != newVal) {
              mgr_.CurrentView.NeedSort = true;
            }
          }
        }
      }

      // From here the cache takes the incoming values, layer-wide fields first, since the viewport
      // fallbacks below read them.
      cache_.Name = props["Name"].GetValue(ltr).ToString();
      cache_.IsOn = (object)!((bool)props["IsOff"].GetValue(ltr));
      cache_.IsFrozen = props["IsFrozen"].GetValue(ltr);
      cache_.IsLocked = props["IsLocked"].GetValue(ltr);
      cache_.Color = props["Color"].GetValue(ltr);
      cache_.LinetypeName = (string)mgr_.LinetypeCache.MapObjectIdToName(((AcWin.Data.IDataItem)iLinetype).ObjectId);
      cache_.LineWeight = props["LineWeight"].GetValue(ltr);
      AcCol.Transparency transparency = (AcCol.Transparency)(props["Transparency"].GetValue(ltr));
      int alpha = 0;
      // Same integer conversion as the database path: alpha 255 yields "0" and alpha 0 yields
      // "100".
      if (transparency.IsByAlpha) {
        alpha = ((255 - transparency.Alpha) * 100) / 255;
      }
      string str = Convert.ToString(alpha);
      cache_.Transparency = str;
      cache_.PlotStyleName = props["PlotStyleName"].GetValue(ltr).ToString();
      cache_.IsPlottable = props["IsPlottable"].GetValue(ltr);
      // The current-viewport freeze state is asked of the ViewportManager by id_, not read from
      // the data item.
      cache_.ViewportVisibilityCurrent = (object)(mgr_.ViewportManager.IsLayerFrozen_NoTransaction(id_));
      cache_.ViewportVisibilityDefault = props["ViewportVisibilityDefault"].GetValue(ltr);
      cache_.Description = props["Description"].GetValue(ltr).ToString();
      cache_.IsErased = (bool)props["IsErased"].GetValue(ltr);
      cache_.IsReconciled = (bool)props["IsReconciled"].GetValue(ltr);

      ObjectId realVpId = editingViewportId_;
      if (realVpId.IsNull) {
        realVpId = mgr_.ViewportManager.RealViewportId;
      }
      if (realVpId.IsNull) {
        cache_.IsOverride = false;
        cache_.ViewportColorIsOverride = false;
        cache_.ViewportLinetypeNameIsOverride = false;
        cache_.ViewportLineWeightIsOverride = false;
        cache_.ViewportTransparencyIsOverride = false;
        cache_.ViewportPlotStyleNameIsOverride = false;
      }
      else {
        // Override flags and values come from the data item's Has...Override and ...Override
        // properties; a false flag makes the viewport value fall back to the layer-wide value.
        cache_.IsOverride = (bool)props["HasViewportOverrides"].GetValue(ltr);
        cache_.ViewportColorIsOverride = (bool)props["HasColorOverride"].GetValue(ltr);
        if (cache_.ViewportColorIsOverride) {
          cache_.ViewportColor = props["ColorOverride"].GetValue(ltr);
        }
        else {
          cache_.ViewportColor = cache_.Color;
        }
        cache_.ViewportLinetypeNameIsOverride = (bool)props["HasLinetypeObjectIdOverride"].GetValue(ltr);
        if (cache_.ViewportLinetypeNameIsOverride) {
          ObjectId objId = (ObjectId)props["LinetypeObjectIdOverride"].GetValue(ltr);
          cache_.ViewportLinetypeName = (string)mgr_.LinetypeCache.MapObjectIdToName(objId);
        }
        else {
          cache_.ViewportLinetypeName = ((string)cache_.LinetypeName).Clone();
        }

        cache_.ViewportLineWeightIsOverride = (bool)props["HasLineWeightOverride"].GetValue(ltr);
        if (cache_.ViewportLineWeightIsOverride) {
          cache_.ViewportLineWeight = props["LineWeightOverride"].GetValue(ltr);
        }
        else {
          cache_.ViewportLineWeight = LineWeight;
        }

        cache_.ViewportTransparencyIsOverride = (bool)props["HasTransparencyOverride"].GetValue(ltr);
        if (cache_.ViewportTransparencyIsOverride) {
          transparency = (AcCol.Transparency)(props["TransparencyOverride"].GetValue(ltr));
          alpha = 0;
          if (transparency.IsByAlpha) {
            alpha = ((255 - transparency.Alpha) * 100) / 255;
          }
          str = Convert.ToString(alpha);
          cache_.ViewportTransparency = str;
        }
        else {
          cache_.ViewportTransparency = Transparency;
        }

        // Protect against setting PlotStyleNameOverride
        // on a CTB drawing. In this case, the database is nonplotstyled,
        // but the LayerTableRecord still reports IsPlotStyleOverridden
        // as true, so we need to test for this case.
        if (id_.Database.PlotStyleMode) {
          cache_.ViewportPlotStyleNameIsOverride = false;
        }
        else {
          cache_.ViewportPlotStyleNameIsOverride = (bool)props["HasPlotStyleNameOverride"].GetValue(ltr);
        }
        // Copied whether or not the override flag is set, including when PlotStyleMode forced it
        // to false.
        cache_.ViewportPlotStyleName = props["PlotStyleNameOverride"].GetValue(ltr);
      }
      cache_.IsDependent = (bool)props["IsDependent"].GetValue(ltr);
    }

    #endregion
    #region Private Member Functions
    /// <summary>
    /// Reads one property straight from the LayerTableRecord rather than the cache. Override and
    /// viewport cases check that a viewport id exists and then jump into the shared open-and-read
    /// block, where an inner switch on the original p picks the value. The IsUsed getter calls it
    /// for existing records; an erased id, an id whose erasure check throws, or a failed Open all
    /// yield boxed false whatever the property type.
    /// </summary>
    private Object GetProperty(LTRProperty p) {
      Object retval = null;
      bool isVPOverride = false;
      LayerTableRecord layerRecord = null;
      LayerViewportProperties vpo = null;

      switch (p) {
        case LTRProperty.kIsOverride:
          // Either viewport id is enough; goto case jumps to the shared block, where the inner
          // switch sees kIsOverride and reads HasViewportOverrides.
          if (editingViewportId_.IsNull == false) {
            goto case LTRProperty.kIsUsed;
          }
          ObjectId realVpId = mgr_.ViewportManager.RealViewportId;
          if (realVpId.IsNull == false) {
            goto case LTRProperty.kIsUsed;
          }
          return (false);
        case LTRProperty.kViewportColorIsOverride:
        case LTRProperty.kViewportColor:
        case LTRProperty.kViewportLinetypeNameIsOverride:
        case LTRProperty.kViewportLinetypeName:
        case LTRProperty.kViewportLineWeightIsOverride:
        case LTRProperty.kViewportLineWeight:
        case LTRProperty.kViewportTransparencyIsOverride:
        case LTRProperty.kViewportTransparency:
        case LTRProperty.kViewportPlotStyleNameIsOverride:
        case LTRProperty.kViewportPlotStyleName:
          // Viewport members need an editing or real viewport id; with neither they return boxed
          // false, even value members such as kViewportColor.
          if (editingViewportId_.IsNull) {
            if (mgr_.ViewportManager.RealViewportId.IsNull) {
              return (false);
            }
          }
          // Tells the shared block to fetch the LayerViewportProperties for that viewport before
          // the inner switch runs.
          isVPOverride = true;
          goto case LTRProperty.kIsUsed;
        case LTRProperty.kIsUsed:
        case LTRProperty.kName:
        case LTRProperty.kIsOn:
        case LTRProperty.kIsFrozen:
        case LTRProperty.kIsLocked:
        case LTRProperty.kColor:
        case LTRProperty.kLinetypeName:
        case LTRProperty.kLineWeight:
        case LTRProperty.kTransparency:
        case LTRProperty.kPlotStyleName:
        case LTRProperty.kIsPlottable:
        case LTRProperty.kViewportVisibilityCurrent:
        case LTRProperty.kViewportVisibilityDefault:
        case LTRProperty.kDescription:
        case LTRProperty.kIsErased:
        case LTRProperty.kIsReconciled:
        case LTRProperty.kIsDependent:
          try {
            // Any exception from the erased check is caught as well, so a stale id reads as false
            // instead of throwing.
            if (id_.IsErased) {
              return false;
            }
          }
          catch (System.Exception) {
            return false;
          }
          // Inside a transaction the record is fetched from it and not closed here; otherwise it
          // is opened directly, with an Open failure giving false, and closed after the read.
          Transaction topTrans = id_.Database.TransactionManager.TopTransaction;
          if (topTrans == null) {
            try {
              layerRecord = (LayerTableRecord)id_.Open(OpenMode.ForRead);
            }
            catch (System.Exception) {
              return false;
            }
          }
          else {
            layerRecord = (LayerTableRecord)topTrans.GetObject(id_, OpenMode.ForRead);
          }
          if (null != layerRecord) {
            if (isVPOverride) {
              ObjectId vpId;
              if (editingViewportId_.IsNull) {
                vpId = mgr_.ViewportManager.RealViewportId;
              }
              else {
                vpId = editingViewportId_;
              }
              vpo = layerRecord.GetViewportOverrides(vpId);
            }
            switch (p) {
              case LTRProperty.kIsUsed:
                // Status example: the current layer with overrides is kUsedCurrentOverride; a
                // non-current unused layer without overrides is kUnused. Erasure outranks every
                // other state.
                AbstractRecord.StatusType sc = AbstractRecord.StatusType.kNull;
                if (layerRecord.IsErased) {
                  sc = AbstractRecord.StatusType.kErased;
                }
                else {
                  // IsOverride goes through the property getter, so it reads the cache or base
                  // value rather than this open record.
                  bool isOVerride = IsOverride;
                  bool isCurrentLayer = (mgr_.CurrentLayer == this);
                  bool isUsed = layerRecord.IsUsed;
                  if (isCurrentLayer) {
                    sc = (isOVerride) ? AbstractRecord.StatusType.kUsedCurrentOverride : AbstractRecord.StatusType.kUsedCurrent;
                  }
                  else {
                    if (isUsed) {
                      sc = (isOVerride) ? AbstractRecord.StatusType.kUsedOverride : AbstractRecord.StatusType.kUsed;
                    }
                    else {
                      sc = (isOVerride) ? AbstractRecord.StatusType.kUnusedOverride : AbstractRecord.StatusType.kUnused;
                    }
                  }
                }
                retval = sc;
                break;
              case LTRProperty.kName:
                retval = ((string)(layerRecord.Name.Clone()));
                break;
              case LTRProperty.kIsOn:
                retval = !layerRecord.IsOff;
                break;
              case LTRProperty.kIsFrozen:
                retval = layerRecord.IsFrozen;
                break;
              case LTRProperty.kIsLocked:
                retval = layerRecord.IsLocked;
                break;
              case LTRProperty.kColor:
                retval = layerRecord.Color;
                break;
              case LTRProperty.kLinetypeName:
                retval = mgr_.LinetypeCache.MapObjectIdToName(layerRecord.LinetypeObjectId);
                break;
              case LTRProperty.kLineWeight:
                retval = layerRecord.LineWeight;
                break;
              case LTRProperty.kTransparency: {
                  int alpha = 0;
                  if (layerRecord.Transparency.IsByAlpha) {
                    // Same percent conversion as in SynchCachedProperties, returned as a string.
                    alpha = ((255 - (layerRecord.Transparency.Alpha)) * 100) / 255;
                  }
                  string str = Convert.ToString(alpha);
                  retval = str;
                }
                break;
              case LTRProperty.kPlotStyleName:
                retval = layerRecord.PlotStyleName;
                break;
              case LTRProperty.kIsPlottable:
                retval = layerRecord.IsPlottable;
                break;
              case LTRProperty.kViewportVisibilityCurrent:
                retval = mgr_.ViewportManager.IsLayerFrozen_NoTransaction(layerRecord);
                break;
              case LTRProperty.kViewportVisibilityDefault:
                retval = layerRecord.ViewportVisibilityDefault;
                break;
              case LTRProperty.kDescription:
                retval = (object)(layerRecord.Description.Clone());
                break;
              case LTRProperty.kIsErased:
                retval = layerRecord.IsErased;
                break;
              case LTRProperty.kIsReconciled:
                retval = layerRecord.IsReconciled;
                break;
              case LTRProperty.kIsOverride:
                ObjectId overrideVpId = editingViewportId_;
                if (overrideVpId.IsNull) {
                  overrideVpId = mgr_.ViewportManager.RealViewportId;
                }
                if (overrideVpId.IsNull) {
                  retval = false;
                }
                else {
                  retval = layerRecord.HasViewportOverrides(overrideVpId);
                }
                break;
              case LTRProperty.kIsDependent:
                retval = (object)(layerRecord.IsDependent);
                break;
              case LTRProperty.kViewportColorIsOverride:
                retval = (vpo != null) ? vpo.IsColorOverridden : false;
                break;
              case LTRProperty.kViewportColor:
                retval = (vpo != null) ? vpo.Color : null;
                break;
              case LTRProperty.kViewportLinetypeNameIsOverride:
                retval = (vpo != null) ? vpo.IsLinetypeOverridden : false;
                break;
              case LTRProperty.kViewportLinetypeName:
                ObjectId ltId = ObjectId.Null;
                if (vpo != null) {
                  ltId = vpo.LinetypeObjectId;
                }
                // With no override object or a null linetype id, retval stays null.
                if (ltId.IsNull == false) {
                  retval = mgr_.LinetypeCache.MapObjectIdToName(ltId);
                }
                break;
              case LTRProperty.kViewportLineWeightIsOverride:
                retval = (vpo != null) ? vpo.IsLineWeightOverridden : false;
                break;
              case LTRProperty.kViewportLineWeight:
                // Without an override object the lineweight falls back to ByLineWeightDefault.
                retval = (vpo != null) ? vpo.LineWeight : Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLineWeightDefault;
                break;
              case LTRProperty.kViewportTransparencyIsOverride:
                retval = (vpo != null) ? vpo.IsTransparencyOverridden : false;
                break;
              case LTRProperty.kViewportTransparency:
                int vpAlpha = 0;
                if (vpo != null) {
                  AcCol.Transparency trans = vpo.Transparency;
                  if (trans.IsByAlpha) {
                    vpAlpha = ((255 - vpo.Transparency.Alpha) * 100) / 255;
                  }
                }
                string vpStr = Convert.ToString(vpAlpha);
                retval = vpStr;
                break;
              case LTRProperty.kViewportPlotStyleNameIsOverride:
                retval = (vpo != null) ? vpo.IsPlotStyleOverridden : false;
                break;
              case LTRProperty.kViewportPlotStyleName:
                retval = (vpo != null) ? vpo.PlotStyleName : null;
                break;
            }
            if (topTrans == null) {
              layerRecord.Close();
            }
          }
          return retval;
      } //end swtich
      // Reached only for a property value outside every case label.
      throw new System.InvalidOperationException();
    }

    /// <summary>
    /// Applies one edit for a layer without realLayer_. The outer switch checks property-specific
    /// rules and then jumps into the shared block at kName; that block builds a CommandPiper bound
    /// to this layer's document unless SkipSend is set, the inner switch on the original p queues
    /// the command, updates the cache and raises the change event, and piper.Send() runs last.
    /// Members without an outer case throw InvalidOperationException.
    /// </summary>
    private void SetProperty(LTRProperty p, Object val) {
      CommandPiper piper = null;

      switch (p) {
        case LTRProperty.kIsFrozen:
          if (((bool)val == true) && (mgr_.CurrentLayer == this)) {
            throw (new CurrentLayerFreezeException(LocalResources.GetString("IDS_NOM_LAYER_FREEZE_CURRENT"), val));
          }
          // Jumps into the shared block; the inner switch still dispatches on kIsFrozen.
          goto case LTRProperty.kName;
        case LTRProperty.kIsReconciled:
          if ((bool)val == false) {
            throw (new System.InvalidOperationException());
          }
          goto case LTRProperty.kName;
        case LTRProperty.kIsErased:
          if (AllowErase == false) {
            throw (new System.InvalidOperationException());
          }
          goto case LTRProperty.kName;
        case LTRProperty.kViewportColor:
        case LTRProperty.kViewportLinetypeName:
        case LTRProperty.kViewportLineWeight:
        case LTRProperty.kViewportTransparency:
        case LTRProperty.kViewportPlotStyleName:
          // Viewport values need an editing or real viewport id; the check runs before any piper
          // is created.
          if (editingViewportId_.IsNull && mgr_.ViewportManager.RealViewportId.IsNull) {
            throw (new System.InvalidOperationException());
          }
          goto case LTRProperty.kName;
        // The following options are setting the value of a layer
        case LTRProperty.kName:
        case LTRProperty.kIsOn:
        case LTRProperty.kIsLocked:
        case LTRProperty.kColor:
        case LTRProperty.kLinetypeName:
        case LTRProperty.kLineWeight:
        case LTRProperty.kTransparency:
        case LTRProperty.kPlotStyleName:
        case LTRProperty.kIsPlottable:
        case LTRProperty.kViewportVisibilityCurrent:
        case LTRProperty.kViewportVisibilityDefault:
        case LTRProperty.kDescription:
          // With SkipSend off a piper is created on every call; if DocumentManager has no document
          // for Database, piper.Document is not assigned here.
          if (skipSend_ == false) {
            piper = mgr_.LayerMgrCtrl.CreateCommandPiper();
            Autodesk.AutoCAD.ApplicationServices.Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.GetDocument(Database);
            if (null != doc) {
              piper.Document = doc;
            }
          }

          // Captured before the inner switch, so commands address the layer by the name cached
          // before this edit.
          String layerName = (String)(cache_.Name);
          switch (p) {
            case LTRProperty.kName: //Name
              // Case-sensitive, so a case-only rename such as "Walls" to "WALLS" is still sent;
              // equal names change nothing, though the piper is still sent.
              if (string.Compare((string)cache_.Name, (string)val, false) != 0) {
                if (null != piper) {
                  // Arguments are the new name, then the old cached name.
                  piper.LayerRename((string)val, (string)(cache_.Name));
                }
                cache_.Name = (string)(((string)val).Clone());
                OnNameChanged();
              }
              break;
            case LTRProperty.kIsOn: //IsOn
              if (piper != null) {
                // Turning off the current layer uses a dedicated command; the IsOn setter has
                // already let the user abort.
                if (((bool)val == false) && (this == mgr_.CurrentLayer)) {
                  piper.LayerOffCurrent(layerName, id_);
                }
                else {
                  piper.LayerOn((bool)val, layerName, id_);
                }
              }
              cache_.IsOn = (object)((bool)val);
              OnIsOnChanged();
              break;
            case LTRProperty.kIsFrozen: //IsFrozen
              if (piper != null) {
                piper.LayerFrozen((bool)val, layerName, id_);
              }
              cache_.IsFrozen = (object)((bool)val);
              OnIsFrozenChanged();
              break;
            case LTRProperty.kIsLocked: //IsLocked
              if (piper != null) {
                piper.LayerLocked((bool)val, layerName, id_);
              }
              cache_.IsLocked = (object)((bool)val);
              OnIsLockedChanged();
              break;
            case LTRProperty.kColor: //Color
              if (piper != null) {
                if (piper.LayerColor((AcCol.Color)val, layerName, id_)) {
                  cache_.Color = (AcCol.Color)(val);
                  OnColorChanged();
                }
              }
              else {
                cache_.Color = (AcCol.Color)(val);
                OnColorChanged();
              }
              break;
            case LTRProperty.kLinetypeName: //LinetypeName
              if (piper != null) {
                piper.LayerLinetype((string)val, layerName, id_);
              }
              cache_.LinetypeName = (string)val;
              OnLinetypeNameChanged();
              break;
            case LTRProperty.kLineWeight://LineWeight
              if (piper != null) {
                piper.LayerLineWeight((LineWeight)val, layerName, id_);
              }
              cache_.LineWeight = (object)((LineWeight)val);
              OnLineWeightChanged();
              break;
            case LTRProperty.kTransparency://Transparency
              // Example: "45" converts to 45 and is accepted, while "95" is above 90 and "abc"
              // fails to convert; both break out, leaving the cache unchanged while the Send step
              // below still runs.
              long ltmp = 0;
              try {
                ltmp = Convert.ToInt64(val);
              }
              catch {
                break;
              }
              if ((ltmp < 0) || (ltmp > 90)) {
                break;
              }
              if (piper != null) {
                piper.LayerTransparency((string)val, layerName);
              }
              cache_.Transparency = (string)val;
              OnTransparencyChanged();
              break;
            case LTRProperty.kPlotStyleName://PlotStyleName
              if (piper != null) {
                piper.LayerPlotStyle((string)val, layerName);
              }
              cache_.PlotStyleName = (string)val;
              OnPlotStyleNameChanged();
              break;
            case LTRProperty.kIsPlottable: //IsPlottable
              if (piper != null) {
                piper.LayerPlot((bool)val, layerName);
              }
              cache_.IsPlottable = (object)((bool)val);
              OnIsPlottableChanged();
              break;
            case LTRProperty.kViewportVisibilityCurrent://ViewportVisibility
              if (piper != null) {
                piper.VplayerFrozen((bool)val, false, layerName, id_);
              }
              cache_.ViewportVisibilityCurrent = (object)((bool)val);
              OnViewportVisibilityCurrentChanged();
              break;
            case LTRProperty.kDescription: //Description
              if (piper != null) {
                // The second argument tells the command whether the cached description was empty
                // before this edit.
                piper.LayerDescription((string)val, (0 == ((string)(cache_.Description)).Length), layerName);
              }
              cache_.Description = ((string)val).Clone();
              OnDescriptionChanged();
              break;
            case LTRProperty.kIsErased: //IsErased - LayerDelete
              // Only true does anything here; AllowErase was already checked in the outer switch.
              if ((bool)val == true) {
                if (piper != null) {
                  piper.LayerDelete(layerName, id_);
                }
                cache_.IsErased = ((bool)val);
                OnIsErasedChanged();
              }
              break;
            case LTRProperty.kIsReconciled: // IsReconciled - LayerRecon
              if ((bool)val == true) {
                if (piper != null) {
                  piper.LayerReconcile(layerName);
                }
                cache_.IsReconciled = (bool)val;
                OnIsReconciledChanged();
              }
              break;
            case LTRProperty.kViewportColor:
              if (piper != null) {
                piper.VplayerColor((AcCol.Color)val, false, layerName, id_);
              }
              cache_.ViewportColor = (AcCol.Color)(val);
              // Setting a viewport value also marks both that value and the layer as overridden
              // for the viewport.
              cache_.ViewportColorIsOverride = true;
              cache_.IsOverride = true;
              OnViewportColorChanged();
              break;
            case LTRProperty.kViewportLinetypeName:
              if (piper != null) {
                piper.VplayerLinetype((string)val, false, layerName, id_);
              }
              cache_.ViewportLinetypeName = (string)(val);
              cache_.ViewportLinetypeNameIsOverride = true;
              cache_.IsOverride = true;
              OnViewportLinetypeNameChanged();
              break;
            case LTRProperty.kViewportLineWeight:
              if (piper != null) {
                piper.VplayerLineWeight((LineWeight)val, false, layerName, id_);
              }
              cache_.ViewportLineWeight = val;
              cache_.ViewportLineWeightIsOverride = true;
              cache_.IsOverride = true;
              OnViewportLineWeightChanged();
              break;
            case LTRProperty.kViewportTransparency:
              // Same 0 to 90 rule as layer transparency, reusing ltmp.
              ltmp = 0;
              try {
                ltmp = Convert.ToInt64(val);
              }
              catch {
                break;
              }
              if ((ltmp < 0) || (ltmp > 90)) {
                break;
              }
              if (piper != null) {
                piper.VplayerTransparency((string)val, false, layerName);
              }
              cache_.ViewportTransparency = (string)(val);
              cache_.ViewportTransparencyIsOverride = true;
              cache_.IsOverride = true;
              OnViewportTransparencyChanged();
              break;
            case LTRProperty.kViewportPlotStyleName:
              if (piper != null) {
                piper.VplayerPlotStyle((string)val, false, layerName);
              }
              cache_.ViewportPlotStyleName = (string)(val);
              cache_.ViewportPlotStyleNameIsOverride = true;
              cache_.IsOverride = true;
              OnViewportPlotStyleNameChanged();
              break;
            case LTRProperty.kViewportVisibilityDefault:
              if (piper != null) {
                piper.VplayerViewportVisibilityDefault((bool)(val), false, layerName);
              }
              cache_.ViewportVisibilityDefault = (object)((bool)(val));
              OnViewportVisibilityDefaultChanged();
              break;
            default:
              throw new System.InvalidOperationException();
          } //end switch
          // Send runs once, after the single queued command, and only when SkipSend was off at the
          // start of the call.
          if (piper != null) {
            piper.Send();
          }
          return;
      } //end switch
      throw new System.InvalidOperationException();
    }
    #endregion

    /// <summary>
    /// Echo events from the drawing-side item come through here. A zero PiperCub.LayerCount means
    /// no echo is pending, so the cache is refreshed from the sender. Above zero, the count is
    /// stepped down and the refresh is skipped.
    /// </summary>
    private void LayerRecordImmediate_PropertyChanged(object sender, PropertyChangedEventArgs e) {
      if (PiperCub.LayerCount == 0) {
        // Calls getCurrViewport for this record's database before the resync, whose override
        // section falls back to the manager's RealViewportId when no editing viewport is set.
        mgr_.ViewportManager.getCurrViewport(Database);
        SynchCachedProperties((ICustomTypeDescriptor)(sender));
      }
      else {
        if (PiperCub.LayerCount > 0) {
          PiperCub.LayerCount--;
        }
      }
    }

    /// <summary>
    /// Detaches the handler attached by the IDataItem constructor; removing a new delegate instance
    /// works because delegates compare by target and method. Requires layerNotify_, which only that
    /// constructor sets.
    /// </summary>
    public void UnwireEvent() {
      layerNotify_.PropertyChanged -= new PropertyChangedEventHandler(LayerRecordImmediate_PropertyChanged);
    }
  }
}
