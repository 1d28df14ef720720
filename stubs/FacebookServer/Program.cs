// Stand-in for the Facebook REST server that FacebookRestClient talks to (a cloud service that
// can't be had). It listens on 127.0.0.1 only and answers what the client parses:
//  - POST /restserver.php, form-urlencoded or multipart/form-data, checked against the MD5
//    signature (the sorted key=value pairs and the application's secret):
//    facebook.auth.createToken, facebook.auth.getSession, facebook.users.getInfo and
//    facebook.photos.upload, which stores the photo as <pid>.jpg and its caption as <pid>.txt;
//  - GET /login.php: the browser sign-in, a plain stand-in that sends the browser on to
//    /desktopapp.php. Any token this server made gets a session for its one account.
// Usage: FacebookServer port folder apiKey secret (it runs until its standard input closes)
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace FacebookServer
{
    /// <summary>
    /// Answers from memory and one folder: the tokens, the sessions and the photo counter live in
    /// static fields, so they start over on each run, and a session never expires. Requests are
    /// served one at a time on the main thread, and each response is closed, even after a 500.
    /// </summary>
    static class Program
    {
        const string Uid = "1";
        static readonly Encoding Bytes = Encoding.GetEncoding("iso-8859-1");
        static readonly HashSet<string> Tokens = new HashSet<string>(), Sessions = new HashSet<string>();
        static string folder, apiKey, secret;
        static int nextId = 1;

        static void Main(string[] args)
        {
            folder = Path.GetFullPath(args[1]);
            apiKey = args[2];
            secret = args[3];
            Directory.CreateDirectory(folder);
            var http = new HttpListener();
            http.Prefixes.Add("http://127.0.0.1:" + args[0] + "/");
            http.Start();
            Console.WriteLine("FacebookServer 127.0.0.1:{0} {1}", args[0], folder);
            // It ends with the program that started it: when its standard input closes.
            new Thread(() => { while (Console.In.ReadLine() != null) { } Environment.Exit(0); }) { IsBackground = true }.Start();
            while (http.IsListening)
            {
                var ctx = http.GetContext();
                try { Answer(ctx); } catch (Exception ex) { Console.WriteLine("error " + ex.Message); ctx.Response.StatusCode = 500; }
                ctx.Response.Close();
            }
        }

        static void Answer(HttpListenerContext ctx)
        {
            string path = ctx.Request.Url.AbsolutePath;
            if (path == "/login.php") { ctx.Response.Redirect("/desktopapp.php?auth_token=" + ctx.Request.QueryString["auth_token"]); return; }
            if (path == "/desktopapp.php") { Write(ctx, "text/html", "<html><body>Signed in. Return to the application.</body></html>"); return; }
            if (path != "/restserver.php" || ctx.Request.HttpMethod != "POST") { ctx.Response.StatusCode = 404; return; }
            string body;
            using (var ms = new MemoryStream()) { ctx.Request.InputStream.CopyTo(ms); body = Bytes.GetString(ms.ToArray()); }
            string photo = null;
            var form = new List<KeyValuePair<string, string>>();
            var boundary = Regex.Match(ctx.Request.ContentType ?? "", "boundary=(.+)$");
            if (boundary.Success)
            {
                foreach (var part in body.Split(new[] { "--" + boundary.Groups[1].Value }, StringSplitOptions.None))
                {
                    int head = part.IndexOf("\r\n\r\n");
                    if (head < 0) continue;
                    string headers = part.Substring(0, head), value = part.Substring(head + 4);
                    if (value.EndsWith("\r\n")) value = value.Substring(0, value.Length - 2);
                    var name = Regex.Match(headers, "[; ]name=\"([^\"]*)\"");
                    if (name.Success) form.Add(new KeyValuePair<string, string>(name.Groups[1].Value, value));
                    else if (headers.Contains("filename=")) photo = value;
                }
            }
            else
            {
                foreach (var pair in body.Split('&').Where(p => p.Length > 0))
                {
                    int eq = pair.IndexOf('=');
                    // Values stay URL-encoded here, where a form-urlencoded server would decode
                    // them, so the signature and the stored caption are taken over the encoded
                    // text.
                    form.Add(new KeyValuePair<string, string>(eq < 0 ? pair : pair.Substring(0, eq), eq < 0 ? "" : pair.Substring(eq + 1)));
                }
            }
            var args = form.GroupBy(p => p.Key).ToDictionary(g => g.Key, g => string.Join(",", g.Select(p => p.Value)));
            Func<string, string> arg = k => args.TryGetValue(k, out var v) ? v : "";
            string method = arg("method");
            Write(ctx, "text/xml", Reply(method, args, arg, photo));
        }

        static string Reply(string method, Dictionary<string, string> args, Func<string, string> arg, string photo)
        {
            if (arg("api_key") != apiKey) return Error(101, "Invalid API key", method);
            string signed = string.Concat(args.Keys.Where(k => k != "sig").OrderBy(k => k, StringComparer.Ordinal).Select(k => k + "=" + args[k])) + secret;
            string sig = string.Concat(MD5.Create().ComputeHash(Bytes.GetBytes(signed)).Select(b => b.ToString("x2")));
            if (sig != arg("sig")) return Error(104, "Incorrect signature", method);
            switch (method)
            {
                case "facebook.auth.createToken":
                    string token = Guid.NewGuid().ToString("N");
                    Tokens.Add(token);
                    return Response("auth_createToken", token);
                case "facebook.auth.getSession":
                    if (!Tokens.Remove(arg("auth_token"))) return Error(100, "Invalid parameter", method);
                    string session = Guid.NewGuid().ToString("N") + "-" + Uid;
                    Sessions.Add(session);
                    return Response("auth_getSession", "<session_key>" + session + "</session_key><uid>" + Uid + "</uid><expires>0</expires>");
            }
            if (!Sessions.Contains(arg("session_key"))) return Error(102, "Session key invalid or no longer valid", method);
            switch (method)
            {
                case "facebook.users.getInfo":
                    // The account's profile: each field asked for, empty where the account has none.
                    var profile = new Dictionary<string, string> { { "uid", Uid }, { "first_name", Environment.UserName } };
                    string user = string.Concat(arg("fields").Split(',').Select(f => "<" + f + ">" + X(profile.TryGetValue(f, out var v) ? v : "") + "</" + f + ">"));
                    return Response("users_getInfo", arg("uids").Split(',').Contains(Uid) ? "<user>" + user + "</user>" : "");
                case "facebook.photos.upload":
                    if (photo == null) return Error(324, "Requires upload file", method);
                    string pid = (nextId++).ToString();
                    // The upload is stored byte for byte under a .jpg name whatever its format;
                    // nothing is resized or checked.
                    File.WriteAllBytes(Path.Combine(folder, pid + ".jpg"), Bytes.GetBytes(photo));
                    File.WriteAllText(Path.Combine(folder, pid + ".txt"), arg("caption"));
                    string src = "http://127.0.0.1/photos/" + pid + ".jpg";
                    return Response("photos_upload", "<pid>" + pid + "</pid><aid>" + X(arg("aid")) + "</aid><owner>" + Uid + "</owner><src>" + src +
                        "</src><link>" + src + "</link><caption>" + X(arg("caption")) + "</caption><created>" + DateTimeOffset.UtcNow.ToUnixTimeSeconds() + "</created>");
            }
            return Error(3, "Unknown method", method);
        }

        static string X(string s) { return SecurityElement.Escape(s); }

        static string Response(string name, string content)
        {
            return "<?xml version=\"1.0\" encoding=\"UTF-8\"?><" + name + "_response>" + content + "</" + name + "_response>";
        }

        static string Error(int code, string message, string method)
        {
            return "<?xml version=\"1.0\" encoding=\"UTF-8\"?><error_response list=\"false\"><error_code>" + code + "</error_code><error_msg>" + message +
                "</error_msg><request_args list=\"true\"><arg><key>method</key><value>" + X(method) + "</value></arg></request_args></error_response>";
        }

        static void Write(HttpListenerContext ctx, string type, string text)
        {
            var body = Encoding.UTF8.GetBytes(text);
            ctx.Response.ContentType = type;
            ctx.Response.OutputStream.Write(body, 0, body.Length);
        }
    }
}
