// Stand-in for the architecture add-on's layer-standard module AecLayerManagerUI.arx, managed side
// (native/AecLayerManagerUI.c forwards to it; 026's AutodeskAec.dll.config maps the module's name to
// libAecLayerManagerUI.so). Per drawing it keeps the current layer standard, each layer's standard
// and description, the layer key style (layer keys and the layer names they give), the key overrides
// and the standard layer filters. A standard names a layer by one value of each of its fields, joined
// by its separator; a layer's description is the descriptions of its values. The module's dialogs ask
// on the command line; the filter files are asked for as the file dialogs ask (a prompt with FILEDIA 0).
// Strings go both ways as BSTRs, as the callers make and free them.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Xml.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using CadHost.Native;

namespace AecHost
{
    public static class NativeBridge
    {
        [DllImport("AecLayerManagerUI", EntryPoint = "Host_Register")]
        private static extern void RegisterLayerManager(string name, IntPtr function);

        public static void Register()
        {
            NativeEntries.Register(RegisterLayerManager, typeof(NativeBridge));
        }

        private sealed class LayerStandard
        {
            public string Name;
            public string Separator;
            public string[] Fields;
            public Dictionary<string, string>[] Values;

            /// <summary>The name's value of each field (as the standard writes it), or null when the name
            /// does not follow the standard.</summary>
            public string[] Parts(string layerName)
            {
                string[] parts = layerName.Split(new[] { Separator }, StringSplitOptions.None);
                if (parts.Length != Fields.Length || parts.Where((p, i) => !Values[i].ContainsKey(p)).Any())
                    return null;
                return parts.Select((p, i) => Values[i].Keys.First(k => string.Equals(k, p, StringComparison.OrdinalIgnoreCase))).ToArray();
            }

            public string Describe(string[] parts)
            {
                return string.Join(" ", parts.Select((p, i) => Values[i][p]));
            }
        }

        /// <summary>A standard from its fields, each "Field:VALUE=Description,...".</summary>
        private static LayerStandard Standard(string name, string separator, params string[] fields)
        {
            return new LayerStandard
            {
                Name = name,
                Separator = separator,
                Fields = fields.Select(f => f.Substring(0, f.IndexOf(':'))).ToArray(),
                Values = fields.Select(f => f.Substring(f.IndexOf(':') + 1).Split(',').ToDictionary(v => v.Split('=')[0], v => v.Split('=')[1], StringComparer.OrdinalIgnoreCase)).ToArray(),
            };
        }

        private static readonly LayerStandard[] standards =
        {
            Standard("AIA (256 Color)", "-", "Discipline:A=Architectural,S=Structural,M=Mechanical,E=Electrical,C=Civil,G=General",
                "Major:WALL=Walls,DOOR=Doors,GLAZ=Windows,FLOR=Floors,ROOF=Roofs,GRID=Column grids,ANNO=Annotation,EQPM=Equipment"),
            Standard("BS1192 Descriptive", "_", "Agent:A=Architect,S=Structural engineer,M=Mechanical engineer,E=Electrical engineer",
                "Element:Walls=Walls,Doors=Doors,Windows=Windows,Floors=Floors,Roofs=Roofs,Grids=Grids,Text=Text", "Presentation:M=Model,P=Plot"),
        };

        private sealed class StandardFilter
        {
            public string Name;
            public LayerStandard Standard;
            public string[] Patterns;
        }

        private sealed class Drawing
        {
            public LayerStandard Standard = standards[0];
            public readonly Dictionary<long, string> LayerStandards = new Dictionary<long, string>();
            public readonly Dictionary<long, string> Descriptions = new Dictionary<long, string>();
            public readonly Dictionary<string, string> Keys = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            public readonly Dictionary<string, string> Overrides = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            public readonly List<StandardFilter> Filters = new List<StandardFilter>();
        }

        private static readonly ConditionalWeakTable<Database, Drawing> drawings = new ConditionalWeakTable<Database, Drawing>();

        private static Drawing Current { get { return drawings.GetValue(HostApplicationServices.WorkingDatabase, d => new Drawing()); } }

        private static Editor Editor { get { return Application.DocumentManager.MdiActiveDocument.Editor; } }

        /// <summary>The layer the module is handed (its id's pointer).</summary>
        private static LayerTableRecord Layer(IntPtr layer)
        {
            return (LayerTableRecord)new ObjectId(layer).GetObject(OpenMode.ForRead);
        }

        private static LayerStandard StandardOf(Drawing drawing, LayerTableRecord layer)
        {
            string name;
            return drawing.LayerStandards.TryGetValue(layer.Handle.Value, out name) ? standards.First(s => s.Name == name) : drawing.Standard;
        }

        /// <summary>The answer (the current value on an empty one), or null when cancelled.</summary>
        private static string Ask(string message, string current)
        {
            PromptResult result = Editor.GetString(new PromptStringOptions("\n" + message + (current == null ? "" : " <" + current + ">") + ": ") { AllowSpaces = true, UseDefaultValue = current != null, DefaultValue = current });
            return result.Status == PromptStatus.OK ? result.StringResult.Trim() : null;
        }

        private static LayerStandard AskStandard(LayerStandard current)
        {
            string name;
            while (!string.IsNullOrEmpty(name = Ask("Layer standard [" + string.Join("/", standards.Select(s => s.Name)) + "]", current.Name)))
            {
                LayerStandard standard = standards.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
                if (standard != null)
                    return standard;
                Editor.WriteMessage("No layer standard {0}.\n", name);
            }
            return null;
        }

        private static IntPtr editorCallback;

        /// <summary>The caller's editor of a standard filter's properties (0 = done); answers the one before.</summary>
        [NativeEntry("SetEditorCallback")]
        private static IntPtr SetEditorCallback(IntPtr callback)
        {
            IntPtr previous = editorCallback;
            editorCallback = callback;
            return previous;
        }

        [NativeEntry("getNumberOfLayerStandards")]
        private static int GetNumberOfLayerStandards() { return standards.Length; }

        [NativeEntry("getLayerStandardName")]
        private static IntPtr GetLayerStandardName(int index)
        {
            return index >= 0 && index < standards.Length ? Marshal.StringToBSTR(standards[index].Name) : IntPtr.Zero;
        }

        /// <summary>The standard given to the layer, "" when none is.</summary>
        [NativeEntry("getStandardNameOfLayer")]
        private static IntPtr GetStandardNameOfLayer(IntPtr layer)
        {
            string name;
            return Marshal.StringToBSTR(Current.LayerStandards.TryGetValue(Layer(layer).Handle.Value, out name) ? name : "");
        }

        [NativeEntry("setLayerStandardName")]
        private static void SetLayerStandardName(IntPtr layer, IntPtr standardName)
        {
            long handle = Layer(layer).Handle.Value;
            Current.LayerStandards[handle] = Marshal.PtrToStringBSTR(standardName);
            Current.Descriptions.Remove(handle);
        }

        /// <summary>1 when the layer's name follows the standard.</summary>
        [NativeEntry("isLayerNameStandard")]
        private static int IsLayerNameStandard(IntPtr layer, IntPtr standardName)
        {
            string name = Marshal.PtrToStringBSTR(standardName);
            LayerStandard standard = standards.FirstOrDefault(s => s.Name == name);
            return standard != null && standard.Parts(Layer(layer).Name) != null ? 1 : 0;
        }

        /// <summary>The description the layer was created with, else its values' descriptions under its
        /// standard (the drawing's where it has none); none where its name does not follow it.</summary>
        [NativeEntry("getLayerDecription")]
        private static IntPtr GetLayerDescription(IntPtr layer)
        {
            Drawing drawing = Current;
            LayerTableRecord record = Layer(layer);
            string description;
            if (drawing.Descriptions.TryGetValue(record.Handle.Value, out description))
                return Marshal.StringToBSTR(description);
            string[] parts = StandardOf(drawing, record).Parts(record.Name);
            return parts == null ? IntPtr.Zero : Marshal.StringToBSTR(StandardOf(drawing, record).Describe(parts));
        }

        /// <summary>The Layer Standards dialog: the drawing's layer standard.</summary>
        [NativeEntry("standardLayerSelectDlg")]
        private static void StandardLayerSelectDialog()
        {
            LayerStandard standard = AskStandard(Current.Standard);
            if (standard != null)
                Current.Standard = standard;
        }

        /// <summary>The layer key style: each key typed is given a layer name of the drawing's standard.</summary>
        [NativeEntry("layerKeyStyleDlg")]
        private static void LayerKeyStyleDialog()
        {
            Drawing drawing = Current;
            foreach (KeyValuePair<string, string> key in drawing.Keys)
                Editor.WriteMessage("{0}: {1}\n", key.Key, key.Value);
            string name;
            for (string key; !string.IsNullOrEmpty(key = Ask("Layer key to set or <Enter> to end", null)); )
            {
                drawing.Keys.TryGetValue(key, out name);
                if (string.IsNullOrEmpty(name = Ask("Layer name for " + key.ToUpperInvariant(), name)))
                    return;
                string[] parts = drawing.Standard.Parts(name);
                if (parts == null)
                    Editor.WriteMessage("{0} does not follow {1}.\n", name, drawing.Standard.Name);
                else
                    drawing.Keys[key.ToUpperInvariant()] = string.Join(drawing.Standard.Separator, parts);
            }
        }

        /// <summary>The key overrides: a value of a field that replaces the key's own (* for none).</summary>
        [NativeEntry("layerKeyOverridesDlg")]
        private static void LayerKeyOverridesDialog()
        {
            Drawing drawing = Current;
            LayerStandard standard = drawing.Standard;
            for (int i = 0; i < standard.Fields.Length; i++)
            {
                string value;
                drawing.Overrides.TryGetValue(standard.Fields[i], out value);
                value = Ask(standard.Fields[i] + " override [" + string.Join("/", standard.Values[i].Keys) + "/*]", value ?? "*");
                if (value == null)
                    return;
                if (value == "*")
                    drawing.Overrides.Remove(standard.Fields[i]);
                else if (standard.Values[i].ContainsKey(value))
                    drawing.Overrides[standard.Fields[i]] = standard.Values[i].Keys.First(k => string.Equals(k, value, StringComparison.OrdinalIgnoreCase));
                else
                    Editor.WriteMessage("{0} is no {1} of {2}.\n", value, standard.Fields[i], standard.Name);
            }
        }

        /// <summary>Add Layer by Standard: a layer key of the key style, or a value for each field; the
        /// overrides applied; the description (its values' by default); the layer made with its standard.</summary>
        [NativeEntry("layerCreateDlg")]
        private static void LayerCreateDialog()
        {
            Drawing drawing = Current;
            LayerStandard standard = drawing.Standard;
            string key = Ask("Layer key or <Enter> for the fields", null), name;
            if (key == null)
                return;
            string[] parts = new string[standard.Fields.Length];
            if (key.Length > 0)
            {
                if (!drawing.Keys.TryGetValue(key, out name) || (parts = standard.Parts(name)) == null)
                {
                    Editor.WriteMessage("No layer key {0} for {1}.\n", key, standard.Name);
                    return;
                }
            }
            else
                for (int i = 0; i < parts.Length; i++)
                {
                    string value = Ask(standard.Fields[i] + " [" + string.Join("/", standard.Values[i].Keys) + "]", null);
                    if (string.IsNullOrEmpty(value))
                        return;
                    if (standard.Values[i].ContainsKey(value))
                        parts[i] = standard.Values[i].Keys.First(k => string.Equals(k, value, StringComparison.OrdinalIgnoreCase));
                    else
                    {
                        Editor.WriteMessage("{0} is no {1} of {2}.\n", value, standard.Fields[i], standard.Name);
                        i--;
                    }
                }
            string overridden;
            for (int i = 0; i < parts.Length; i++)
                if (drawing.Overrides.TryGetValue(standard.Fields[i], out overridden))
                    parts[i] = overridden;
            name = string.Join(standard.Separator, parts);
            string description = Ask("Description", standard.Describe(parts));
            if (description == null)
                return;
            Database database = HostApplicationServices.WorkingDatabase;
            using (Transaction transaction = database.TransactionManager.StartTransaction())
            {
                LayerTable layers = (LayerTable)transaction.GetObject(database.LayerTableId, OpenMode.ForWrite);
                if (layers.Has(name))
                {
                    Editor.WriteMessage("Layer {0} already exists.\n", name);
                    return;
                }
                long handle = layers.Add(new LayerTableRecord { Name = name }).Handle.Value;
                transaction.Commit();
                drawing.LayerStandards[handle] = standard.Name;
                drawing.Descriptions[handle] = description;
            }
            Editor.WriteMessage("Layer {0} created.\n", name);
        }

        /// <summary>A new standard filter, its properties given by the caller's editor; kept when it answers 0.</summary>
        [NativeEntry("newStdLayerFilterProperties")]
        private static IntPtr NewStandardFilter()
        {
            Drawing drawing = Current;
            StandardFilter filter = new StandardFilter { Name = "Standard Filter" + (drawing.Filters.Count + 1), Standard = drawing.Standard, Patterns = drawing.Standard.Fields.Select(f => "*").ToArray() };
            IntPtr pointer = GCHandle.ToIntPtr(GCHandle.Alloc(filter));
            // Mono hands back the caller's own delegate for a pointer it made of one, so it is invoked as it comes.
            if (editorCallback != IntPtr.Zero && (int)Marshal.GetDelegateForFunctionPointer(editorCallback, typeof(Sig_I_P)).DynamicInvoke(pointer) == 0)
            {
                drawing.Filters.Add(filter);
                return pointer;
            }
            GCHandle.FromIntPtr(pointer).Free();
            return IntPtr.Zero;
        }

        /// <summary>The standard filter's properties: name, standard and a name pattern per field; the
        /// filter, or none when cancelled.</summary>
        [NativeEntry("stdLayerFilterProperties")]
        private static IntPtr StandardFilterProperties(IntPtr pointer)
        {
            StandardFilter filter = (StandardFilter)GCHandle.FromIntPtr(pointer).Target;
            string name = Ask("Filter name", filter.Name);
            LayerStandard standard = string.IsNullOrEmpty(name) ? null : AskStandard(filter.Standard);
            if (standard == null)
                return IntPtr.Zero;
            string[] patterns = new string[standard.Fields.Length];
            for (int i = 0; i < patterns.Length; i++)
                if (string.IsNullOrEmpty(patterns[i] = Ask(standard.Fields[i] + " pattern", standard == filter.Standard ? filter.Patterns[i] : "*")))
                    return IntPtr.Zero;
            filter.Name = name;
            filter.Standard = standard;
            filter.Patterns = patterns;
            return pointer;
        }

        /// <summary>Saves the drawing's standard filters to a file.</summary>
        [NativeEntry("saveFilterTreeDlg")]
        private static void SaveFilterTreeDialog()
        {
            var dialog = new Autodesk.AutoCAD.Windows.SaveFileDialog("Save Layer Filters", "LayerFilters", "xml", "AecLayerFilters", Autodesk.AutoCAD.Windows.SaveFileDialog.SaveFileDialogFlags.PromptOverwrite);
            if (dialog.ShowModal() != true)
                return;
            new XElement("LayerFilters", Current.Filters.Select(f => new XElement("Filter", new XAttribute("Name", f.Name), new XAttribute("Standard", f.Standard.Name),
                f.Standard.Fields.Select((field, i) => new XElement("Field", new XAttribute("Name", field), new XAttribute("Pattern", f.Patterns[i])))))).Save(dialog.Filename);
            Editor.WriteMessage("{0} layer filters saved.\n", Current.Filters.Count);
        }

        /// <summary>Loads standard filters from a file; one of a name the drawing has replaces it.</summary>
        [NativeEntry("loadFilterTreeDlg")]
        private static void LoadFilterTreeDialog()
        {
            var dialog = new Autodesk.AutoCAD.Windows.OpenFileDialog("Load Layer Filters", "LayerFilters", "xml", "AecLayerFilters", Autodesk.AutoCAD.Windows.OpenFileDialog.OpenFileDialogFlags.FileMustExist);
            if (dialog.ShowDialog() != System.Windows.Forms.DialogResult.OK)
                return;
            List<StandardFilter> filters = XElement.Load(dialog.Filename).Elements("Filter").Select(e => new StandardFilter
            {
                Name = (string)e.Attribute("Name"),
                Standard = standards.First(s => s.Name == (string)e.Attribute("Standard")),
                Patterns = e.Elements("Field").Select(f => (string)f.Attribute("Pattern")).ToArray(),
            }).ToList();
            Current.Filters.RemoveAll(f => filters.Any(n => n.Name == f.Name));
            Current.Filters.AddRange(filters);
            Editor.WriteMessage("{0} layer filters loaded.\n", filters.Count);
        }
    }
}
