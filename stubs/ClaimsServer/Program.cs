// ClaimsServer: a stand-in for the remote claims server (電子請求受付システム) that cannot be had
// here. The claim API library (001, NetworkLogic.CallSendShoriJoho) sends it one request per
// ProcessName; it answers from its own records in a data folder (Records.cs), listening only
// on 127.0.0.1.
//
//   mono ClaimsServer.exe <port> <data folder>        e.g. mono bin/ClaimsServer.exe 8765 serverdata
//
// Request: an HTTP POST of form fields (application/x-www-form-urlencoded, UTF-8): processName
// (the library's ProcessName member name), userId and password where the process needs a login,
// and the request data's own keys. Reply: text/xml, a DataSet's XML with its schema, whose tables
// and columns carry the names of the library's typed DataSets; ShoriKekkaJouhou (KekkaCode "0001"
// success, "0002" user error such as a failed login, "0003" function error; MessageID; MessageNaiyou).
// A file named "maintenance" in the data folder makes every request answer 503. The sending
// client's requests (field uji.verb, form or multipart) are answered by ClientApi.cs.
//
// Data folder, seeded by hand (tab-separated UTF-8, a line of column names first; Records.Layout
// names the columns): users.tsv, claims.tsv, cancels.tsv, tsuuchi.tsv with the documents in
// tsuuchi/, oshirase.tsv with the attachments in oshirase/<oshiraseBangou>/, kidoku.tsv, and the
// files that GetShiteiFile fetches in files/<directory>/: api/SeikyuInfoDefinition…,
// manual/<id>_<name>.<ext> (ManualList.csv is made from these), client/<update file>. The server
// writes what each sent claim held into shinsei/<toutatsuBangou>/; its signing certificate there
// (shomei.cer, DER) is the one a "kcps" inspection result is encrypted for.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;

namespace ClaimsServer
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length < 2 || !int.TryParse(args[0], out int port))
            {
                Console.Error.WriteLine("usage: ClaimsServer.exe <port> <data folder>");
                return 1;
            }
            using (Server server = Server.Start(port, args[1]))
            {
                server.Log = Console.Out;
                Console.WriteLine("ClaimsServer listening on {0} with data in {1}", server.Url, server.Records.Folder);
                Thread.Sleep(Timeout.Infinite);
            }
            return 0;
        }
    }

    /// <summary>The listener: requests are answered one at a time, in order.</summary>
    public sealed class Server : IDisposable
    {
        private readonly HttpListener listener = new HttpListener();
        private readonly Thread loop;
        private readonly ClientApi client;

        private Server(int port, string dataFolder)
        {
            Url = "http://127.0.0.1:" + port + "/";
            Records = new Records(dataFolder);
            client = new ClientApi(Records);
            listener.Prefixes.Add(Url);
            listener.Start();
            loop = new Thread(Loop) { IsBackground = true, Name = "ClaimsServer" };
            loop.Start();
        }

        public string Url { get; }

        public Records Records { get; }

        /// <summary>Where each request is logged, one line each; nowhere unless set.</summary>
        public TextWriter Log { get; set; } = TextWriter.Null;

        public static Server Start(int port, string dataFolder)
        {
            return new Server(port, dataFolder);
        }

        public void Dispose()
        {
            listener.Close();
        }

        private void Loop()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try
                {
                    context = listener.GetContext();
                }
                catch (Exception)
                {
                    return; // closed
                }
                Answer(context);
            }
        }

        private void Answer(HttpListenerContext context)
        {
            HttpListenerResponse response = context.Response;
            try
            {
                if (File.Exists(Records.PathOf("maintenance")))
                {
                    Status(response, 503, "maintenance");
                    return;
                }
                if (context.Request.HttpMethod != "POST")
                {
                    Status(response, 405, "POST only");
                    return;
                }
                var files = new Dictionary<string, (string Name, byte[] Data)>();
                Dictionary<string, string> form = (context.Request.ContentType ?? "").StartsWith("multipart/form-data")
                    ? ClientApi.ReadMultipart(context.Request, files) : ReadForm(context.Request);
                if (form.ContainsKey("uji.verb"))
                {
                    Log.WriteLine("{0:HH:mm:ss} {1} -> {2}", DateTime.Now, form["uji.verb"], client.Answer(context, form, files));
                    return;
                }
                DataSet reply = null;
                if (form.ContainsKey("processName"))
                {
                    reply = new LibraryApi(Records).Answer(form);
                }
                if (reply == null)
                {
                    Status(response, 400, "unknown request");
                    return;
                }
                var body = new MemoryStream();
                reply.WriteXml(body, XmlWriteMode.WriteSchema);
                response.ContentType = "text/xml; charset=utf-8";
                response.ContentLength64 = body.Length;
                response.OutputStream.Write(body.ToArray(), 0, (int)body.Length);
                response.OutputStream.Close();
                DataRow result = reply.Tables["ShoriKekkaJouhou"].Rows[0];
                Log.WriteLine("{0:HH:mm:ss} {1} {2} -> {3} {4}", DateTime.Now, form["processName"],
                    form.TryGetValue("userId", out string user) ? user : "-", result["KekkaCode"], result["MessageID"]);
            }
            catch (Exception e)
            {
                Log.WriteLine(e);
                try { Status(response, 500, e.Message); } catch (Exception) { }
            }
        }

        private void Status(HttpListenerResponse response, int code, string text)
        {
            byte[] body = Encoding.UTF8.GetBytes(text);
            response.StatusCode = code;
            response.ContentType = "text/plain; charset=utf-8";
            response.ContentLength64 = body.Length;
            response.OutputStream.Write(body, 0, body.Length);
            response.OutputStream.Close();
            Log.WriteLine("{0:HH:mm:ss} HTTP {1} {2}", DateTime.Now, code, text);
        }

        private static Dictionary<string, string> ReadForm(HttpListenerRequest request)
        {
            var form = new Dictionary<string, string>();
            string body;
            using (var reader = new StreamReader(request.InputStream, Encoding.UTF8)) body = reader.ReadToEnd();
            foreach (string pair in body.Split('&'))
            {
                if (pair.Length == 0) continue;
                int eq = pair.IndexOf('=');
                string key = eq < 0 ? pair : pair.Substring(0, eq);
                string value = eq < 0 ? "" : pair.Substring(eq + 1);
                form[Unescape(key)] = Unescape(value);
            }
            return form;
        }

        private static string Unescape(string text)
        {
            return Uri.UnescapeDataString(text.Replace('+', ' '));
        }
    }
}
