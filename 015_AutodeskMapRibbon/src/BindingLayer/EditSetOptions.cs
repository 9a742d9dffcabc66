/*
 * Keeps one WPF-bindable set of edit-set options in step with a native RuleEventOption object, in
 * both directions. Each dependency property takes its default from the native object. Native
 * change events write the matching property, and most property-changed callbacks push the new
 * value back to the native side. The auto-update-edits checked state works differently: a UI
 * change queues the _MAPEDITSETAUTO command instead of calling a setter, and the state is also
 * re-read whenever another drawing becomes current.
 */
using System;
using System.Windows;
using AcMapRibbonWrapper;
using System.Windows.Threading;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Spatial.Studio.UI;

namespace Autodesk.Map.Ribbon.BindingLayer
{
    public class EditSetOptions : DependencyObject
    {   
        /// <summary>
        /// Each default value is read through Instance, so initializing these static fields
        /// constructs the singleton and reads the native options at that moment. Later native
        /// changes arrive only through the events wired in the constructor.
        /// </summary>
        public static DependencyProperty IgnoreRulesProperty = DependencyProperty.Register("IsIgnoreRules", typeof(bool), typeof(EditSetOptions), new PropertyMetadata(Instance.m_Option.GetIgnoreRuleOptionChanged(), OnIgnoreRulePropertyChanged));
        public static DependencyProperty AutoCheckOutProperty = DependencyProperty.Register("AutoCheckOut", typeof(bool), typeof(EditSetOptions), new PropertyMetadata(Instance.m_Option.GetAutoCheckOutEnabled(), OnAutoCheckOutPropertyChanged));
        public static DependencyProperty AutoUpdateEditsProperty = DependencyProperty.Register("AutoUpdateEdits", typeof(bool), typeof(EditSetOptions), new PropertyMetadata(Instance.m_Option.GetAutoUpdateEditsChecked(), OnAutoUpdateEditsPropertyChanged));
        /// <summary>
        /// There is no changed callback here: the enabled flag flows only from the native side to
        /// the UI, through OnAutoUpdateEditsOptionChanged.
        /// </summary>
        public static DependencyProperty AutoUpdateEditsEnableProperty = DependencyProperty.Register("AutoUpdateEditsEnable", typeof(bool), typeof(EditSetOptions), new PropertyMetadata(Instance.m_Option.GetAutoUpdateEditsEnabled()));
        public static DependencyProperty ArcTessellationProperty = DependencyProperty.Register("ArcTessellationEnable", typeof(bool), typeof(EditSetOptions), new PropertyMetadata(Instance.m_Option.GetArcTessellationEnabled(), OnArcTessellationPropertyChanged));

        private RuleEventOption m_Option; 

        public static EditSetOptions _instance;
        /// <summary>
        /// Created on first access. The constructor is private, so this is the only instance the
        /// static callbacks reach through Instance.
        /// </summary>
        public static EditSetOptions Instance
        {
            get
            {
                if (_instance == null)
                    _instance = new EditSetOptions();

                return _instance;
            }
        }

        private EditSetOptions()
        {
            m_Option = new RuleEventOption();

            m_Option.OnIgnoreRuleOptionChanged += new RuleEventOption.IgnoreRuleOptionChangedHandler(OnIgnoreRuleOptionChanged);
            m_Option.OnAutoCheckOutOptionChanged += new RuleEventOption.AutoCheckOutOptionChangedHandler(OnAutoCheckOutOptionChanged);
            // The native check-state event goes to OnAutoUpdateEditsOptionCheckChanged, and the
            // enable-state event goes to OnAutoUpdateEditsOptionChanged.
            m_Option.OnAutoUpdateEditsOptionChanged += new RuleEventOption.AutoUpdateEditsOptionChangedHandler(OnAutoUpdateEditsOptionCheckChanged); 
            m_Option.OnAutoUpdateEditsOptionEnableChanged += new RuleEventOption.AutoUpdateEditsOptionEnableChangedHandler(OnAutoUpdateEditsOptionChanged);
            m_Option.OnArcTessellationOptionChanged += new RuleEventOption.ArcTessellationOptionChangedHandler(OnArcTessellationOptionChanged);

            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.DocumentBecameCurrent += new Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventHandler(DocumentManager_DocumentBecameCurrent);
        }
        
        /// <summary>
        /// Re-reads the checked state when a different drawing becomes current. Because the new
        /// value then equals the native state, OnAutoUpdateEditsPropertyChanged sends no command.
        /// </summary>
        private void DocumentManager_DocumentBecameCurrent(object sender, Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs e)
        {
            IsAutoUpdateEditsChecked = m_Option.GetAutoUpdateEditsChecked();
        }

        /// <summary>
        /// Ignore rule attributes and connectivity rule.
        /// </summary>
        public bool IsIgnoreRules
        {
            get
            {
                return (bool)GetValue(IgnoreRulesProperty);
            }
            set
            {
                SetValue(IgnoreRulesProperty, value);
            }
        }

        /// <summary>
        /// This is the native-to-UI path. If the value differs, OnIgnoreRulePropertyChanged runs
        /// next and writes the same value back to the native object.
        /// </summary>
        private void OnIgnoreRuleOptionChanged(bool bIgnore)
        {
            IsIgnoreRules = bIgnore;
        }

        /// <summary>
        /// A static WPF callback that runs only when the value actually changes. It ignores d and
        /// updates the singleton's native object.
        /// </summary>
        private static void OnIgnoreRulePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            Instance.m_Option.SetIgnoreRuleOptionChanged((bool)e.NewValue);
        }

        /// <summary>
        /// Auto tessellation of arcs in line features in polyline
        /// </summary>
        public bool IsArcTessellation
        {
            get
            {
                return (bool)GetValue(ArcTessellationProperty);
            }
            set
            {
                SetValue(ArcTessellationProperty, value);
            }
        }

        private void OnArcTessellationOptionChanged(bool bEnabled)
        {
            IsArcTessellation = bEnabled;
        }

        /// <summary>
        /// Stores the new value natively first, then calls
        /// RibbonAccessor.NotifyTessellateOptionChanged.
        /// </summary>
        private static void OnArcTessellationPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            Instance.m_Option.SetArcTessellationEnabled((bool)e.NewValue);
            RibbonAccessor.NotifyTessellateOptionChanged();
        }

        /// <summary>
        /// IsEnabled for check out edit menu item.
        /// </summary>
        public bool IsAutoCheckOutEnabled
        {
            get
            {
                return (bool)GetValue(AutoCheckOutProperty);
            }
            set
            {
                SetValue(AutoCheckOutProperty, value);
            }
        }
 
        private void OnAutoCheckOutOptionChanged(bool bEnabled)
        {
            IsAutoCheckOutEnabled = bEnabled;
        }

        private static void OnAutoCheckOutPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            Instance.m_Option.SetAutoCheckOutEnabled((bool)e.NewValue);
        }

        /// <summary>
        /// IsEnabled for delineation edit items. 
        /// </summary>
        public bool IsAutoUpdateEditsEnabled
        {
            get
            {
                return (bool)GetValue(AutoUpdateEditsEnableProperty);
            }
            set
            {
                SetValue(AutoUpdateEditsEnableProperty, value);
            }
        }

        /// <summary>
        /// IsChecked for delineation edit items.
        /// </summary>
        public bool IsAutoUpdateEditsChecked
        {
            get
            {
                return (bool)GetValue(AutoUpdateEditsProperty);
            }
            set
            {
                SetValue(AutoUpdateEditsProperty, value);
            }
        }

        /// <summary>
        /// Handles the native enable-state event. If the enabled flag changed, it is stored and the
        /// checked state is re-read. If the flag is unchanged and true, the checked state is
        /// updated only when it differs. If it stays false, nothing happens. Example: enabled going
        /// from true to false sets IsAutoUpdateEditsEnabled to false and reloads
        /// IsAutoUpdateEditsChecked.
        /// </summary>
        private void OnAutoUpdateEditsOptionChanged(bool bEnabled)
        {
            // Dependency properties must be set on the dispatcher's thread. When the event arrives
            // on another thread, the else branch repeats the same logic synchronously through
            // Dispatcher.Invoke.
            if (this.CheckAccess())
            {
                if (IsAutoUpdateEditsEnabled != bEnabled)
                {
                    IsAutoUpdateEditsEnabled = bEnabled;
                    IsAutoUpdateEditsChecked = Instance.m_Option.GetAutoUpdateEditsChecked();
                }
                else if (bEnabled)
                {
                    bool bIsChecked = Instance.m_Option.GetAutoUpdateEditsChecked();
                    if (IsAutoUpdateEditsChecked != bIsChecked)
                    {
                        IsAutoUpdateEditsChecked = bIsChecked;
                    }
                }
            }
            else
            {
                Dispatcher.Invoke(DispatcherPriority.Normal, new Action(() =>
                {
                    if (IsAutoUpdateEditsEnabled != bEnabled)
                    {
                        IsAutoUpdateEditsEnabled = bEnabled;
                        IsAutoUpdateEditsChecked = Instance.m_Option.GetAutoUpdateEditsChecked();
                    }
                    else if (bEnabled)
                    {
                        bool bIsChecked = Instance.m_Option.GetAutoUpdateEditsChecked();
                        if (IsAutoUpdateEditsChecked != bIsChecked)
                        {
                            IsAutoUpdateEditsChecked = bIsChecked;
                        }
                    }
                }));
            }
        }

        /// <summary>
        /// Handles the native check-state event and writes the property only when the value
        /// differs.
        /// </summary>
        private void OnAutoUpdateEditsOptionCheckChanged(bool bChecked)
        {
            if (IsAutoUpdateEditsChecked != bChecked)
            {
                IsAutoUpdateEditsChecked = bChecked;
            }
        }

        private static void OnAutoUpdateEditsPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            // A value that already matches the native state, such as one set from the native event
            // or a document switch, sends nothing. Otherwise the _MAPEDITSETAUTO command is queued
            // in the active document rather than calling a native setter.
            if (((bool)e.NewValue) != Instance.m_Option.GetAutoUpdateEditsChecked())
            {
                Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("_MAPEDITSETAUTO\n", true, false, false);
            }
        }
    }
}
