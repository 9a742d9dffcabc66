using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace Renritor.Forms
{
    /// <summary>What the map interface asks of a session's application: its web session id and messages to the browser.</summary>
    public partial class Application
    {
        /// <summary>The web client's session id; the browser's main window is named "Main" and this id.</summary>
        public string SessionId { get; set; }

        /// <summary>Shows the text in a message box of the session's browser window.</summary>
        public void MessageBox(string text)
        {
            web.AddJavaScriptCode("alert('" + Tools.ToJava(text) + "');");
        }

        public void MessageBox(string text, string caption)
        {
            MessageBox(caption + "\n\n" + text);
        }

        public void MsgBox(string text)
        {
            MessageBox(text);
        }

        /// <summary>Has the browser show the map again.</summary>
        public void Refresh()
        {
            Documents.Refresh();
        }
    }

    public static partial class Tools
    {
        /// <summary>The text as HTML (special characters encoded).</summary>
        public static string ToHtml(string text)
        {
            return System.Web.HttpUtility.HtmlEncode(text);
        }

        /// <summary>The part of the text before the first separator; rest gets the part after it (empty without one).</summary>
        public static string StrSplit(string text, ref string rest, string separator)
        {
            int index = text.IndexOf(separator, StringComparison.Ordinal);
            if (index < 0)
            {
                rest = string.Empty;
                return text;
            }
            rest = text.Substring(index + separator.Length);
            return text.Substring(0, index);
        }

        /// <summary>The first point of a digitizing result ("x|y|x|y..."); null when it holds none.</summary>
        public static Renritor.Graphic.Point EnCodePoint(string text)
        {
            double[] values = Ordinates(text);
            return values == null || values.Length < 2 ? null : new Renritor.Graphic.Point(values[0], values[1]);
        }

        /// <summary>The line of a digitizing result ("x|y|x|y..."); null when it holds fewer than two points.</summary>
        public static Renritor.Graphic.LineString EnCodeLineString(string text)
        {
            double[] values = Ordinates(text);
            if (values == null || values.Length < 4)
                return null;
            Renritor.Graphic.LineString line = new Renritor.Graphic.LineString();
            for (int i = 0; i + 1 < values.Length; i += 2)
                line.Add(new Renritor.Graphic.LinePoint(values[i], values[i + 1]));
            return line;
        }

        /// <summary>The polygon of a digitizing result ("x|y|x|y..."); null when it holds fewer than three points.</summary>
        public static Renritor.Graphic.Polygon EnCodePolygon(string text)
        {
            Renritor.Graphic.LineString line = EnCodeLineString(text);
            return line == null || line.Count < 3 ? null : new Renritor.Graphic.Polygon(line);
        }

        private static double[] Ordinates(string text)
        {
            if (string.IsNullOrEmpty(text))
                return null;
            string[] parts = text.Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries);
            double[] values = new double[parts.Length];
            for (int i = 0; i < parts.Length; i++)
                if (!double.TryParse(parts[i], NumberStyles.Float, CultureInfo.InvariantCulture, out values[i]))
                    return null;
            return values;
        }
    }
}

namespace Renritor.Forms.Web
{
    /// <summary>Script code built line by line for the session's browser window.</summary>
    public class Stream
    {
        private readonly StringBuilder text = new StringBuilder();

        public Stream AppendLine(string line)
        {
            text.AppendLine(line);
            return this;
        }

        public Stream AppendFormat(string format, params object[] args)
        {
            text.AppendFormat(format, args);
            return this;
        }

        public Stream AppendFormatLine(string format, params object[] args)
        {
            text.AppendFormat(format, args).AppendLine();
            return this;
        }

        public override string ToString()
        {
            return text.ToString();
        }
    }
}

namespace Renritor.Forms.Web
{
    /// <summary>
    /// A question put to the session's browser: the script the caller sends names it by its
    /// <see cref="Guid"/>; <see cref="Run"/> waits until the browser's answer comes in through
    /// <see cref="Answer"/>. A thread serving a page request cannot wait for the browser (the page
    /// that would carry the question has not gone out yet), so there the interaction is not available.
    /// </summary>
    public class Interaction
    {
        private static readonly Dictionary<string, Interaction> pending = new Dictionary<string, Interaction>();
        private readonly System.Threading.ManualResetEvent answered = new System.Threading.ManualResetEvent(false);

        public Interaction()
        {
            Guid = System.Guid.NewGuid().ToString();
        }

        public string Guid { get; private set; }

        /// <summary>The browser's answer; empty until it came.</summary>
        public string Value { get; private set; } = string.Empty;

        public bool IsAvailable
        {
            get { return System.Web.HttpContext.Current == null; }
        }

        /// <summary>Waits for the browser's answer; false where no interaction is available.</summary>
        public bool Run()
        {
            if (!IsAvailable)
                return false;
            lock (pending)
                pending[Guid] = this;
            answered.WaitOne();
            return true;
        }

        /// <summary>Hands the browser's answer to the interaction of the id; false when none waits for it.</summary>
        public static bool Answer(string guid, string value)
        {
            Interaction interaction;
            lock (pending)
            {
                if (!pending.TryGetValue(guid, out interaction))
                    return false;
                pending.Remove(guid);
            }
            interaction.Value = value ?? string.Empty;
            interaction.answered.Set();
            return true;
        }
    }
}

namespace Renritor.Forms
{
    public partial class WebState
    {
        /// <summary>Whether the very code is already waiting for the next page.</summary>
        public bool JavaScriptCodeAdded(string code)
        {
            lock (javaScriptCode)
                return javaScriptCode.Contains(code);
        }
    }
}
