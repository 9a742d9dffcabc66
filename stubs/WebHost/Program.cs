// Stand-in for the front end of Mono's xsp4 web server. Debian 12's xsp4 (4.2) does not start on its
// Mono 6.8: its server class needs TLS types that Mono.Security no longer holds. This host does what
// xsp4 does for a site on this machine: it listens on 127.0.0.1 and hands each request to the
// site's ASP.NET application (Mono's System.Web, the same runtime xsp4 uses).
//   mono out/WebHost.exe --root <site folder> --port <port> [--vpath <virtual path, default />]
// The site's bin folder must hold WebHost.exe (ASP.NET loads the host class from there). Addresses under
// /mapguide (the site's MapGuide_WebApp_Root) go to the map server's viewer stand-in (Viewer.cs), which runs in the site's domain.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Web;
using System.Web.Hosting;

namespace WebHost
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            string root = ".";
            string vpath = "/";
            int port = 8080;
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                if (args[i] == "--root")
                    root = args[i + 1];
                else if (args[i] == "--port")
                    port = int.Parse(args[i + 1]);
                else if (args[i] == "--vpath")
                    vpath = args[i + 1];
            }
            root = Path.GetFullPath(root);
            Host host = (Host)ApplicationHost.CreateApplicationHost(typeof(Host), vpath, root);
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add(string.Format("http://127.0.0.1:{0}/", port));
            listener.Start();
            Console.WriteLine("Listening on http://127.0.0.1:{0}{1} for {2}", port, vpath, root);
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                System.Threading.ThreadPool.QueueUserWorkItem(_ => Serve(host, context));
            }
        }

        private static void Serve(Host host, HttpListenerContext context)
        {
            try
            {
                byte[] body;
                using (MemoryStream ms = new MemoryStream())
                {
                    context.Request.InputStream.CopyTo(ms);
                    body = ms.ToArray();
                }
                List<string> headers = new List<string>();
                foreach (string name in context.Request.Headers.AllKeys)
                    headers.Add(name + ": " + context.Request.Headers[name]);
                Response response = context.Request.Url.AbsolutePath.StartsWith("/mapguide/", StringComparison.OrdinalIgnoreCase)
                    ? host.Viewer(context.Request.Url.Query.TrimStart('?')) : host.Process(context.Request.HttpMethod, context.Request.Url.AbsolutePath, context.Request.Url.Query.TrimStart('?'),
                    context.Request.RawUrl, headers.ToArray(), body, context.Request.RemoteEndPoint.Address.ToString(), context.Request.RemoteEndPoint.Port,
                    context.Request.LocalEndPoint.Port);
                context.Response.StatusCode = response.Status;
                foreach (string header in response.Headers)
                {
                    int colon = header.IndexOf(':');
                    string name = header.Substring(0, colon), value = header.Substring(colon + 1).Trim();
                    // Content-Length from ASP.NET is dropped because the whole body has already
                    // been collected; the length written below is taken from that body's size.
                    if (string.Equals(name, "Content-Length", StringComparison.OrdinalIgnoreCase))
                        continue;
                    if (string.Equals(name, "Content-Type", StringComparison.OrdinalIgnoreCase))
                        context.Response.ContentType = value;
                    else if (string.Equals(name, "Location", StringComparison.OrdinalIgnoreCase))
                        context.Response.RedirectLocation = value;
                    else
                        context.Response.Headers.Add(name, value);
                }
                // Responses are not streamed to the client. The site's domain collects the whole
                // body, since FlushResponse sends nothing before its final flush, and the body
                // goes out here in one write.
                context.Response.ContentLength64 = response.Body.Length;
                context.Response.OutputStream.Write(response.Body, 0, response.Body.Length);
            }
            catch (Exception e)
            {
                Console.Error.WriteLine(e);
                // If processing fails before anything is written, the client gets status 500 with
                // an empty body, and the error is only printed to standard error.
                context.Response.StatusCode = 500;
            }
            context.Response.Close();
        }
    }

    /// <summary>A response, handed back from the site's domain.</summary>
    [Serializable]
    public class Response
    {
        public int Status = 200;
        public List<string> Headers = new List<string>();
        public byte[] Body = new byte[0];
    }

    /// <summary>Lives in the site's domain and runs one request at a time through ASP.NET.</summary>
    public class Host : MarshalByRefObject
    {
        public override object InitializeLifetimeService()
        {
            return null;
        }

        public Response Viewer(string query)
        {
            return WebHost.Viewer.Serve(query);
        }

        public Response Process(string verb, string path, string query, string rawUrl, string[] headers, byte[] body, string remoteAddress, int remotePort, int localPort)
        {
            Response response = new Response();
            WorkerRequest request = new WorkerRequest(verb, path, query, rawUrl, headers, body, remoteAddress, remotePort, localPort, response);
            HttpRuntime.ProcessRequest(request);
            request.Done.WaitOne();
            return response;
        }
    }

    /// <summary>One request as ASP.NET reads it: its line, headers and body; the response collected.</summary>
    public class WorkerRequest : SimpleWorkerRequest
    {
        private readonly string verb, path, query, rawUrl, remoteAddress, filePath, pathInfo;
        private readonly int remotePort, localPort;
        private readonly byte[] body;
        private readonly Dictionary<string, string> headers = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private readonly Response response;
        private readonly MemoryStream output = new MemoryStream();
        public readonly System.Threading.ManualResetEvent Done = new System.Threading.ManualResetEvent(false);

        public WorkerRequest(string verb, string path, string query, string rawUrl, string[] headers, byte[] body, string remoteAddress, int remotePort, int localPort, Response response)
            : base(string.Empty, query, TextWriter.Null)
        {
            this.verb = verb;
            this.path = path;
            // A path on past a file's name (/site/Service.asmx/Method) is the file's path info.
            System.Text.RegularExpressions.Match file = System.Text.RegularExpressions.Regex.Match(path, @"^(.*?/[^/]+\.[A-Za-z0-9]+)(/.*)$");
            filePath = file.Success ? file.Groups[1].Value : path;
            pathInfo = file.Success ? file.Groups[2].Value : string.Empty;
            this.query = query;
            this.rawUrl = rawUrl;
            this.body = body;
            this.remoteAddress = remoteAddress;
            this.remotePort = remotePort;
            this.localPort = localPort;
            this.response = response;
            foreach (string header in headers)
            {
                int colon = header.IndexOf(':');
                this.headers[header.Substring(0, colon)] = header.Substring(colon + 1).Trim();
            }
        }

        public override string GetHttpVerbName() { return verb; }
        public override string GetUriPath() { return path; }
        public override string GetQueryString() { return query; }
        public override byte[] GetQueryStringRawBytes() { return Encoding.ASCII.GetBytes(query); }
        public override string GetRawUrl() { return rawUrl; }
        public override string GetFilePath() { return filePath; }
        public override string GetPathInfo() { return pathInfo; }
        public override string GetAppPath() { return HttpRuntime.AppDomainAppVirtualPath; }

        public override string GetFilePathTranslated()
        {
            string relative = filePath.Length >= GetAppPath().Length ? filePath.Substring(GetAppPath().Length) : string.Empty;
            return Path.Combine(HttpRuntime.AppDomainAppPath, relative.TrimStart('/').Replace('/', Path.DirectorySeparatorChar));
        }
        public override string GetRemoteAddress() { return remoteAddress; }
        public override int GetRemotePort() { return remotePort; }
        public override string GetLocalAddress() { return "127.0.0.1"; }
        public override int GetLocalPort() { return localPort; }
        public override string GetServerName() { return "127.0.0.1"; }

        public override string GetKnownRequestHeader(int index)
        {
            string value;
            return headers.TryGetValue(GetKnownRequestHeaderName(index), out value) ? value : null;
        }

        public override string GetUnknownRequestHeader(string name)
        {
            string value;
            return headers.TryGetValue(name, out value) ? value : null;
        }

        public override string[][] GetUnknownRequestHeaders()
        {
            List<string[]> list = new List<string[]>();
            foreach (KeyValuePair<string, string> header in headers)
                if (GetKnownRequestHeaderIndex(header.Key) < 0)
                    list.Add(new[] { header.Key, header.Value });
            return list.ToArray();
        }

        public override byte[] GetPreloadedEntityBody() { return body; }
        public override bool IsEntireEntityBodyIsPreloaded() { return true; }
        /// <summary>
        /// The whole request body was read into memory before processing, so ASP.NET always gets it
        /// preloaded and nothing is read from the connection afterwards.
        /// </summary>
        public override int ReadEntityBody(byte[] buffer, int size) { return 0; }

        public override string GetServerVariable(string name)
        {
            switch (name)
            {
                case "REMOTE_HOST":
                case "REMOTE_ADDR":
                    return remoteAddress;
                case "APPL_PHYSICAL_PATH":
                    return HttpRuntime.AppDomainAppPath;
                default:
                    return base.GetServerVariable(name);
            }
        }

        public override void SendStatus(int statusCode, string statusDescription) { response.Status = statusCode; }
        public override void SendKnownResponseHeader(int index, string value) { response.Headers.Add(GetKnownResponseHeaderName(index) + ": " + value); }
        public override void SendUnknownResponseHeader(string name, string value) { response.Headers.Add(name + ": " + value); }
        public override void SendResponseFromMemory(byte[] data, int length) { output.Write(data, 0, length); }

        public override void SendResponseFromFile(string filename, long offset, long length)
        {
            using (FileStream file = File.OpenRead(filename))
            {
                file.Seek(offset, SeekOrigin.Begin);
                byte[] data = new byte[length];
                int read = file.Read(data, 0, data.Length);
                output.Write(data, 0, read);
            }
        }

        public override void FlushResponse(bool finalFlush)
        {
            if (finalFlush)
                EndOfRequest();
        }

        public override void EndOfRequest()
        {
            response.Body = output.ToArray();
            Done.Set();
        }
    }
}
