/*
 * Declares what a concrete map interface must implement, together with the small types its calls
 * exchange. Many members address a database connection through the int handle that AddConnection
 * returns, instead of through the TBConnection itself. ImplementedMembers reports which optional
 * groups a map supports. Keyword prompts build a MapPromptKeyWordCollection that later matches a
 * typed answer, and prompt results pair a MapPromptStatus with the value read. MapFeatureClassFIDs
 * groups feature ids by feature class for highlighting and regeneration, and IMapInterfaceService
 * hands the application its one map interface.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Renritor.Data;
using Renritor.Map.PromptResults;

namespace Renritor.Map
{
    /// <summary>
    /// What a map interface does for the product's jobs (the web site's is the map server's, 133): the
    /// database connections it shows by handle, digitizing, prompts, marking, highlighting and zooming,
    /// selection and its message line. <see cref="ImplementedMembers"/> says which groups it implements.
    /// </summary>
    public abstract partial class MapInterface
    {
        /// <summary>The groups of members a map interface implements.</summary>
        [Flags]
        public enum ImplementedMask
        {
            /// <summary>
            /// Each member is its own power of two, so groups combine with |: ElementSelection |
            /// ElementZoom | SelectionChangedEvent is 1 + 8 + 256 = 265, and None (0) means no
            /// optional group.
            /// </summary>
            None = 0,
            ElementSelection = 1,
            AreaSelect = 2,
            WindowGeometry = 4,
            ElementZoom = 8,
            LayerControl = 16,
            LayerEditing = 32,
            LayerDrawing = 64,
            LayerGroups = 128,
            SelectionChangedEvent = 256,
            SelectionDataExtractEvent = 512,
            WindowChangedEvent = 1024
        }

        /// <summary>
        /// A group is present when its bit is set, so test it with (ImplementedMembers &amp;
        /// ImplementedMask.AreaSelect) != 0.
        /// </summary>
        public abstract ImplementedMask ImplementedMembers { get; }
        public abstract string DisplayName { get; }
        public abstract bool CanWrite { get; }
        public abstract bool ConnectedToServer { get; }

        /// <summary>Shows the connection's data in the map; answers its handle.</summary>
        public abstract int AddConnection(TBConnection tbConnection);
        /// <summary>
        /// Takes the handle that AddConnection or GetConnectionHandle gave, not the connection
        /// itself.
        /// </summary>
        public abstract void CloseConnection(int connectionHandle);
        public abstract int GetConnectionHandle(TBConnection tbConnection);
        public abstract TBConnection GetTBConnection(int connectionHandle);
        public abstract int[] Connections { get; }
        public abstract void SetDBWorkspaceID(int connectionHandle, long jobID);
        public abstract void SetJobHistoricalView(int connectionHandle, string historicalDate);

        /// <summary>
        /// The distance comes back through the ref parameter; the caller must assign it before the
        /// call, and an implementation may read that value.
        /// </summary>
        public abstract bool GetDistance(int connectionHandle, string prompt, double dFromX, double dFromY, ref double distance);
        /// <summary>
        /// The default is a value together with its measuring unit; the angle comes back through
        /// orientationGon by ref.
        /// </summary>
        public abstract bool GetOrientation(int connectionHandle, string prompt, double dFromX, double dFromY, MeasuringUnitOptions.MeasuringUnitDoubleOption defaultValue, ref double orientationGon);
        public abstract int GetKeyword(string question, string[] keywordList);
        /// <summary>
        /// The options form carries each keyword's global and display name and the index of a
        /// default, where the string-array form carries only the words.
        /// </summary>
        public abstract int GetKeyword(MapPromptKeywordOptions options);
        public abstract bool GetYesNo(string question);
        public abstract bool GetYesNo(string question, ref bool aborted);
        /// <summary>
        /// The three arrays are passed by ref, so an implementation can replace them with new
        /// arrays of any length instead of only filling the caller's.
        /// </summary>
        public abstract MapPromptStatus GetLinkInfo(string prompt, ref int[] arrHandles, ref long[] arrFIDs, ref long[] arrTabIDs);
        public abstract MapPromptStatus GetLinkInfo(ref int[] arrHandles, ref long[] arrFIDs, ref long[] arrTabIDs);

        public abstract double[] DigitizePoint(int connectionHandle, string prompt, string featureTableName, int noDimensions, bool onlyOne);
        public abstract Renritor.Graphic.LineString DigitizeLineString(int connectionHandle, string prompt, string featureTableName, int noDimensions, bool onlyOne);
        public abstract Renritor.Graphic.Polygon DigitizePolygon(int connectionHandle, string prompt, string featureTableName, int noDimensions, bool onlyOne);
        public abstract Renritor.Graphic.Polygon GetPolygon(int connectionHandle, string prompt);
        public abstract Renritor.Graphic.Polygon GetRectangle(int connectionHandle, string firstPrompt, string secondPrompt);
        public abstract double[] GetDrawingExtrems(int connectionHandle);
        /// <summary>
        /// The FIDs go in by value; the four coordinate arrays come back by ref.
        /// </summary>
        public abstract void GetPointGeometries(int connectionHandle, long[] arrFIDs, ref double[] arrX, ref double[] arrY, ref double[] arrZ, ref double[] arrOri);
        public abstract Renritor.Graphic.Geometry GetLSGeometry(int connectionHandle, long FID, int noDimensions);

        public abstract void MarkPoints(int connectionHandle, long[] FIDs, string symbolName);
        public abstract void MarkPoints(int connectionHandle, double[] coordinates, string symbolName);
        public abstract void UnmarkPoints(int connectionHandle);
        public abstract void UnmarkPoints(int connectionHandle, double[] coordinates, double tolerance);
        /// <summary>
        /// Takes the class-to-ids map that MapFeatureClassFIDs.Add builds; highlightMode is a plain
        /// int.
        /// </summary>
        public abstract void HighlightFeaturesEx(int connectionHandle, MapFeatureClassFIDs fcFIDs, int highlightMode, ZoomInformation zoomInfo);
        public abstract void ZoomGoTo(int connectionHandle, double minX, double minY, double maxX, double maxY);

        /// <summary>
        /// Select, Update and Delete share one shape: a prompt goes in, feature ids and table ids
        /// come back by ref, and the call answers a bool.
        /// </summary>
        public abstract bool Select(int connectionHandle, string prompt, ref long[] arrFIDs, ref long[] arrTabIDs);
        public abstract bool Update(int connectionHandle, string prompt, ref long[] arrFIDs, ref long[] arrTabIDs);
        public abstract bool Delete(int connectionHandle, string prompt, ref long[] arrFIDs, ref long[] arrTabIDs);

        public abstract void Regenerate(int connectionHandle, MapFeatureClassFIDs featureClassFIDs);
        public abstract void RefreshGraphics();
        public abstract void UnhighlightFeatures(int connectionHandle);
        public abstract MapPromptPointResult GetPoint(int connectionHandle, string prompt);
        /// <summary>
        /// Answers how the prompt ended as a status and passes the chosen feature id, table id and
        /// both point indexes back by ref.
        /// </summary>
        public abstract MapPromptStatus ChooseFeature(int connectionHandle, string prompt, ref long FID, ref long TID, ref int firstPointIndex, ref int secondPointIndex);
        public abstract void WriteMessage(string message);
        /// <summary>
        /// Only this overload takes hintImportant; MessageReceivedEventArgs carries the same flag
        /// with the message.
        /// </summary>
        public abstract void WriteMessage(string message, bool hintImportant);
    }

    public delegate void MessageReceivedEventHandler(object sender, MessageReceivedEventArgs e);

    /// <summary>A message for the map's message line; <see cref="Cancel"/> keeps it from being shown.</summary>
    public class MessageReceivedEventArgs : EventArgs
    {
        private readonly System.ComponentModel.CancelEventArgs cancelArgs;

        public MessageReceivedEventArgs(bool hintImportant, string message, System.ComponentModel.CancelEventArgs cancelArgs)
        {
            HintImportant = hintImportant;
            Message = message;
            // Holds a reference to the caller's CancelEventArgs, not a copy of its value, so
            // setting Cancel here is seen by whoever holds that object; a null argument makes
            // every use of Cancel throw NullReferenceException.
            this.cancelArgs = cancelArgs;
        }

        public bool HintImportant { get; private set; }

        public string Message { get; private set; }

        public bool Cancel
        {
            get { return cancelArgs.Cancel; }
            set { cancelArgs.Cancel = value; }
        }
    }

    /// <summary>Values in a measuring unit, as prompts offer them for a default.</summary>
    public class MeasuringUnitOptions
    {
        /// <summary>A number with its measuring unit.</summary>
        public class MeasuringUnitDoubleOption
        {
            public MeasuringUnitDoubleOption(double value, Renritor.Data.UnitSupport.MeasuringUnit unit)
            {
                // Value and Unit are set only here, so an option keeps both for its whole life.
                Value = value;
                Unit = unit;
            }

            public double Value { get; private set; }

            public Renritor.Data.UnitSupport.MeasuringUnit Unit { get; private set; }
        }
    }

    /// <summary>The feature ids of each feature class, as a job hands them to the map to highlight.</summary>
    public class MapFeatureClassFIDs : IEnumerable<KeyValuePair<FeatureClass, ICollection<long>>>
    {
        private readonly Dictionary<FeatureClass, ICollection<long>> fids = new Dictionary<FeatureClass, ICollection<long>>();

        public void Add(FeatureClass featureClass, long fid)
        {
            ICollection<long> list;
            // The first id of a feature class creates that class's list, and later ids are
            // appended to it: Add(A,5), Add(A,5), Add(B,7) gives A → [5, 5] and B → [7], so
            // duplicates are kept. Keys are compared by FeatureClass's own equality.
            if (!fids.TryGetValue(featureClass, out list))
                fids[featureClass] = list = new List<long>();
            list.Add(fid);
        }

        public IEnumerator<KeyValuePair<FeatureClass, ICollection<long>>> GetEnumerator()
        {
            // Dictionary order is not specified, so classes may not come out in the order they
            // were first added.
            return fids.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>How the map zooms to what it highlights.</summary>
    public class ZoomInformation
    {
    }
}

namespace Renritor.Map.PromptResults
{
    /// <summary>How a prompt on the map ended.</summary>
    public enum MapPromptStatus
    {
        OK,
        Cancel,
        /// <summary>
        /// Another name for Cancel, with the same value 1, and the numbering goes on from it: Error
        /// is 2, UndefinedError 7, ExOK 8 and ExError 10. ToString of 1 may give either name.
        /// </summary>
        Canceled = Cancel,
        Error,
        NotConnected,
        NoMapControl,
        NullOrEmpty,
        IsInteractionNotAvailable,
        UndefinedError,
        ExOK,
        ExCanceled,
        ExError
    }

    /// <summary>What a prompt on the map's command line shows.</summary>
    public class MapPromptOptions
    {
        public MapPromptOptions(string message)
        {
            PromptMessage = message;
        }

        public string PromptMessage { get; set; }
    }

    /// <summary>A keyword prompt: its keywords and the default one.</summary>
    public class MapPromptKeywordOptions : MapPromptOptions
    {
        public MapPromptKeywordOptions(string message, string globalKeywords) : base(message)
        {
            KeyWordList = new MapPromptKeyWordCollection();
            // By default the prompt text gets the keywords appended; set this false to keep the
            // message as it is.
            AppendKeywordsToMessage = true;
            // -1 means no default keyword, which Default turns into null.
            DefaultKeyword = -1;
            // "Yes  No" splits into "Yes" and "No" because empty entries are dropped, and each
            // word becomes both the global name and the display text; null or empty adds no
            // keyword.
            if (!string.IsNullOrEmpty(globalKeywords))
                foreach (string keyword in globalKeywords.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries))
                    KeyWordList.Add(keyword, keyword);
        }

        public MapPromptKeyWordCollection KeyWordList { get; private set; }

        public bool AppendKeywordsToMessage { get; set; }

        /// <summary>The index of the default keyword; -1 for none.</summary>
        public int DefaultKeyword { get; set; }

        public MapPromptKeyWord Default
        {
            // Any index outside 0 to Count - 1, including -1, gives null instead of throwing.
            get { return DefaultKeyword >= 0 && DefaultKeyword < KeyWordList.Count ? KeyWordList[DefaultKeyword] : null; }
        }
    }

    /// <summary>A keyword: its global name (for scripts) and its local display text.</summary>
    public class MapPromptKeyWord
    {
        public MapPromptKeyWord(string globalName, string localName)
        {
            GlobalName = globalName;
            DisplayText = localName;
        }

        public string GlobalName { get; private set; }

        public string DisplayText { get; private set; }

        /// <summary>The shortest start of the display text that names it: its first letter.</summary>
        public string LocalNameShortCut
        {
            // Needs a non-empty display text, because Substring(0, 1) on an empty string throws
            // ArgumentOutOfRangeException; two keywords that start with the same letter share a
            // shortcut.
            get { return DisplayText.Substring(0, 1); }
        }

        public string GlobalNameShortCut
        {
            // The whole global name; IndexOf matches it only with a leading underscore.
            get { return GlobalName; }
        }
    }

    public class MapPromptKeyWordCollection : List<MapPromptKeyWord>
    {
        public MapPromptKeyWord Add(string globalName, string localName)
        {
            MapPromptKeyWord keyword = new MapPromptKeyWord(globalName, localName);
            // Calls List<T>.Add with the new keyword and returns it, so the caller can keep the
            // object.
            Add(keyword);
            return keyword;
        }

        public string[] ToDisplayTextStringArray()
        {
            // Display texts come out in list order, so an index into the array is also an index
            // into the collection.
            return ConvertAll(k => k.DisplayText).ToArray();
        }

        /// <summary>The index of the keyword an answer names (its display text, local shortcut or "_" and global name, any case); -1 for none.</summary>
        public int IndexOf(string answer)
        {
            // With "Next" at 0 and "New" at 1, the answers "next", "N" and "_Next" all give 0; "N"
            // also names "New", but FindIndex stops at the first match. The shortcut is read for
            // each keyword whose display text does not match, so an empty display text makes this
            // throw.
            return FindIndex(k => string.Equals(answer, k.DisplayText, StringComparison.OrdinalIgnoreCase)
                || string.Equals(answer, k.LocalNameShortCut, StringComparison.OrdinalIgnoreCase)
                || string.Equals(answer, "_" + k.GlobalNameShortCut, StringComparison.OrdinalIgnoreCase));
        }
    }

    public class MapPromptResult
    {
        public MapPromptResult(MapPromptStatus status)
        {
            // The status is set once, here; each subclass adds only the value that was read.
            Status = status;
        }

        public MapPromptStatus Status { get; private set; }
    }

    public class MapPromptDoubleOptions : MapPromptOptions
    {
        public MapPromptDoubleOptions(string message) : base(message) { }

        public double? DefaultValue { get; set; }
    }

    public class MapPromptStringOptions : MapPromptOptions
    {
        public MapPromptStringOptions(string message) : base(message) { }

        public bool AllowSpaces { get; set; }
    }

    public class MapPromptPointResult : MapPromptResult
    {
        public MapPromptPointResult(MapPromptStatus status, Renritor.Graphic.Point value) : base(status)
        {
            Value = value;
        }

        public Renritor.Graphic.Point Value { get; private set; }
    }

    public class MapPromptDoubleResult : MapPromptResult
    {
        public MapPromptDoubleResult(MapPromptStatus status, double? value) : base(status)
        {
            Value = value;
        }

        /// <summary>
        /// The value is nullable, so a result can carry a status without any number.
        /// </summary>
        public double? Value { get; private set; }
    }

    public class MapPromptStringResult : MapPromptResult
    {
        public MapPromptStringResult(MapPromptStatus status, string value) : base(status)
        {
            StringResult = value;
        }

        public string StringResult { get; private set; }
    }
}

namespace Renritor.Map.MapServices.MapInterfaceService
{
    /// <summary>The application's service that hands out its map interface.</summary>
    public interface IMapInterfaceService : Renritor.Services.IService
    {
        /// <summary>
        /// The property can only be read, so a consumer gets the map interface through this service
        /// but cannot replace it.
        /// </summary>
        Renritor.Map.MapInterface MapInterface { get; }
    }
}
