// Stand-in for the map add-on's ribbon wrapper (AcMapRibbonWrapper), as the map ribbon's edit-set options
// (015's EditSetOptions) use it: the edit-set options (ignore rules, automatic check-out, automatic update
// of edits, which may always be set here, arc tessellation), kept for the session and shared by every
// RuleEventOption; setting one raises its changed event on each. Host command MAPEDITSETAUTO toggles the
// automatic update of edits, as the ribbon's check box asks it to.
using System.Collections.Generic;
using Autodesk.AutoCAD.Runtime;

namespace AcMapRibbonWrapper
{
    public partial class RuleEventOption
    {
        public delegate void IgnoreRuleOptionChangedHandler(bool bIgnore);
        public delegate void AutoCheckOutOptionChangedHandler(bool bEnabled);
        public delegate void AutoUpdateEditsOptionEnableChangedHandler(bool bEnabled);
        public delegate void ArcTessellationOptionChangedHandler(bool bEnabled);

        public event IgnoreRuleOptionChangedHandler OnIgnoreRuleOptionChanged;
        public event AutoCheckOutOptionChangedHandler OnAutoCheckOutOptionChanged;
#pragma warning disable 67 // Edits can always be updated in the console host.
        public event AutoUpdateEditsOptionEnableChangedHandler OnAutoUpdateEditsOptionEnableChanged;
#pragma warning restore 67
        public event ArcTessellationOptionChangedHandler OnArcTessellationOptionChanged;

        private static readonly List<RuleEventOption> _options = new List<RuleEventOption>();
        private static bool _ignoreRules, _autoCheckOut, _autoUpdateEdits, _arcTessellation;
        private static readonly bool _autoUpdateEditsEnabled = true;

        public RuleEventOption()
        {
            lock (_options)
                _options.Add(this);
        }

        private static RuleEventOption[] All
        {
            get { lock (_options) return _options.ToArray(); }
        }

        public bool GetIgnoreRuleOptionChanged() { return _ignoreRules; }
        public bool GetAutoCheckOutEnabled() { return _autoCheckOut; }
        public bool GetAutoUpdateEditsChecked() { return _autoUpdateEdits; }
        public bool GetAutoUpdateEditsEnabled() { return _autoUpdateEditsEnabled; }
        public bool GetArcTessellationEnabled() { return _arcTessellation; }

        public void SetIgnoreRuleOptionChanged(bool value)
        {
            if (_ignoreRules == value) return;
            _ignoreRules = value;
            foreach (RuleEventOption o in All)
                if (o.OnIgnoreRuleOptionChanged != null) o.OnIgnoreRuleOptionChanged(value);
        }

        public void SetAutoCheckOutEnabled(bool value)
        {
            if (_autoCheckOut == value) return;
            _autoCheckOut = value;
            foreach (RuleEventOption o in All)
                if (o.OnAutoCheckOutOptionChanged != null) o.OnAutoCheckOutOptionChanged(value);
        }

        public void SetArcTessellationEnabled(bool value)
        {
            if (_arcTessellation == value) return;
            _arcTessellation = value;
            foreach (RuleEventOption o in All)
                if (o.OnArcTessellationOptionChanged != null) o.OnArcTessellationOptionChanged(value);
        }

        [CommandMethod("MAPHOST", "MAPEDITSETAUTO", CommandFlags.Modal)]
        public void ToggleAutoUpdateEdits()
        {
            if (!_autoUpdateEditsEnabled) return;
            _autoUpdateEdits = !_autoUpdateEdits;
            foreach (RuleEventOption o in All)
                if (o.OnAutoUpdateEditsOptionChanged != null) o.OnAutoUpdateEditsOptionChanged(_autoUpdateEdits);
        }
    }
}
