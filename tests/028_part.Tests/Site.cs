using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace Renritor.Web.Site.Tests
{
    /// <summary>
    /// The built site (out/web) served as /appext on a free loopback port for the test class, with a new copy of the
    /// sample system database under the service name "renritor" (out/renritor.db), which the map's feature source names.
    /// </summary>
    public sealed class Site : IDisposable
    {
        public const string Service = "renritor";
        private Process host;

        public Site()
        {
            string repo = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(typeof(Site).Assembly.Location), "..", "..", ".."));
            string out_ = Path.Combine(repo, "out");
            OutFolder = out_;
            string database = Path.Combine(out_, Service + ".db");
            File.Copy(Renritor.TestSupport.FormScript.SampleDatabase(Service), database, true);

            // The host is ready when it says it listens. Another program may take the free port before the host
            // does (the host then ends): it starts again on another port. A busy machine may take minutes.
            for (int attempt = 0; attempt < 5; attempt++)
            {
                TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
                probe.Start();
                int port = ((IPEndPoint)probe.LocalEndpoint).Port;
                probe.Stop();
                BaseUrl = string.Format("http://127.0.0.1:{0}/appext/", port);

                ProcessStartInfo start = new ProcessStartInfo("mono",  string.Format("\"{0}\" --root \"{1}\" --port {2} --vpath /appext", Path.Combine(out_, "WebHost.exe"), Path.Combine(out_, "web"), port))
                {
                    UseShellExecute = false,
                    RedirectStandardOutput = true,
                    RedirectStandardError = true
                };
                start.EnvironmentVariables["MONO_IOMAP"] = "all";
                ManualResetEvent listening = new ManualResetEvent(false);
                host = Process.Start(start);
                host.OutputDataReceived += (s, e) => { if (e.Data != null && e.Data.StartsWith("Listening on")) listening.Set(); };
                host.ErrorDataReceived += (s, e) => { };
                host.BeginOutputReadLine();
                host.BeginErrorReadLine();
                for (int i = 0; i < 1500 && !host.HasExited; i++)
                    if (listening.WaitOne(200))
                        return;
                Dispose();
            }
            throw new InvalidOperationException("The site host did not start.");
        }

        public string BaseUrl { get; private set; }

        /// <summary>The build's out/ folder (the site is out/web).</summary>
        public string OutFolder { get; private set; }

        /// <summary>Ends the host and waits for it: the next fixture copies the database it may still be writing.</summary>
        public void Dispose()
        {
            if (!host.HasExited)
                host.Kill();
            host.WaitForExit();
            host.Dispose();
        }
    }

    /// <summary>A browser: keeps its cookies, follows redirects, posts forms back with their hidden fields.</summary>
    public class Browser
    {
        private readonly CookieContainer cookies = new CookieContainer();
        private readonly string baseUrl;

        public Browser(string baseUrl)
        {
            this.baseUrl = baseUrl;
        }

        /// <summary>The address the last answer came from.</summary>
        public string Url { get; private set; }

        public string Get(string page)
        {
            return Send(page, null);
        }

        /// <summary>The bytes and content type of an address (an image).</summary>
        public byte[] GetBytes(string page, out string contentType)
        {
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(baseUrl + page);
            request.CookieContainer = cookies;
            using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
            using (MemoryStream data = new MemoryStream())
            {
                response.GetResponseStream().CopyTo(data);
                contentType = response.ContentType;
                return data.ToArray();
            }
        }

        /// <summary>Posts a raw body, as the pages' scripts do.</summary>
        public string PostBody(string page, string body)
        {
            return Send(page, body);
        }

        /// <summary>Posts the form of the page's HTML back with the given fields.</summary>
        public string Post(string page, string html, IDictionary<string, string> fields)
        {
            Dictionary<string, string> values = new Dictionary<string, string>();
            foreach (Match m in Regex.Matches(html, "<input type=\"hidden\" name=\"([^\"]+)\" id=\"[^\"]*\" value=\"([^\"]*)\""))
                values[m.Groups[1].Value] = WebUtility.HtmlDecode(m.Groups[2].Value);
            foreach (KeyValuePair<string, string> field in fields)
                values[field.Key] = field.Value;
            StringBuilder body = new StringBuilder();
            foreach (KeyValuePair<string, string> value in values)
                body.Append(body.Length == 0 ? "" : "&").Append(Uri.EscapeDataString(value.Key)).Append('=').Append(Uri.EscapeDataString(value.Value));
            return Send(page, body.ToString());
        }

        /// <summary>Posts the form of the page's HTML back as multipart form data with one file.</summary>
        public string PostFile(string page, string html, IDictionary<string, string> fields, string fileField, string fileName, string content)
        {
            string boundary = "----site" + Guid.NewGuid().ToString("N");
            StringBuilder body = new StringBuilder();
            Dictionary<string, string> values = new Dictionary<string, string>();
            foreach (Match m in Regex.Matches(html, "<input type=\"hidden\" name=\"([^\"]+)\" id=\"[^\"]*\" value=\"([^\"]*)\""))
                values[m.Groups[1].Value] = WebUtility.HtmlDecode(m.Groups[2].Value);
            foreach (KeyValuePair<string, string> field in fields)
                values[field.Key] = field.Value;
            foreach (KeyValuePair<string, string> value in values)
                body.AppendFormat("--{0}\r\nContent-Disposition: form-data; name=\"{1}\"\r\n\r\n{2}\r\n", boundary, value.Key, value.Value);
            body.AppendFormat("--{0}\r\nContent-Disposition: form-data; name=\"{1}\"; filename=\"{2}\"\r\nContent-Type: text/plain\r\n\r\n{3}\r\n--{0}--\r\n", boundary, fileField, fileName, content);
            return Send(page, body.ToString(), "multipart/form-data; boundary=" + boundary);
        }

        /// <summary>Requests the named frame of a frameset page, as the browser loads it (its address taken from the page's).</summary>
        public string Frame(string html, string name)
        {
            Match frame = Regex.Match(html, "<frame src='([^']*)' name='" + name + "'>");
            return Send(new Uri(new Uri(Url), frame.Groups[1].Value).ToString(), null);
        }

        private string Send(string page, string form, string contentType = "application/x-www-form-urlencoded")
        {
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(page.StartsWith("http:") ? page : baseUrl + page);
            request.CookieContainer = cookies;
            request.Timeout = 120000;
            if (form != null)
            {
                request.Method = "POST";
                request.ContentType = contentType;
                byte[] data = Encoding.UTF8.GetBytes(form);
                using (Stream stream = request.GetRequestStream())
                    stream.Write(data, 0, data.Length);
            }
            using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
            using (StreamReader reader = new StreamReader(response.GetResponseStream()))
            {
                Url = response.ResponseUri.ToString();
                return reader.ReadToEnd();
            }
        }
    }
}
