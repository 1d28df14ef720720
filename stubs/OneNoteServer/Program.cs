// Stand-in for the OneNote service and the account sign-in in front of it (outside services that can't be had). It
// listens on 127.0.0.1 only and answers the calls of Miralix's OnenoteAPI and frmOneNote with the JSON they read:
//  - sign-in: /oauth20_authorize.srf (a plain stand-in: no password, it redirects at once with a code),
//    /oauth20_desktop.srf (the redirect page), /oauth20_token.srf (code or refresh token -> tokens);
//  - user info: /v5.0/me;
//  - notebooks, sections and pages under /api/v1.0 and /api/beta, every call with a bearer token it issued.
// The account lives in a folder: <notebook id>/name.txt, <notebook id>/<section id>/name.txt and
// <notebook id>/<section id>/<page id>/ holding page.html and each posted image part.
// Usage: OneNoteServer [port] [folder]   (defaults 18090 ./onenote)
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web.Script.Serialization;

namespace OneNoteServer
{
    static class Program
    {
        static string root;
        static readonly HashSet<string> AccessTokens = new HashSet<string>(), RefreshTokens = new HashSet<string>(), Codes = new HashSet<string>();
        static readonly JavaScriptSerializer Json = new JavaScriptSerializer();

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 18090;
            root = Path.GetFullPath(args.Length > 1 ? args[1] : "onenote");
            Directory.CreateDirectory(root);
            var http = new HttpListener();
            http.Prefixes.Add("http://127.0.0.1:" + port + "/");
            http.Start();
            Console.WriteLine("OneNoteServer 127.0.0.1:{0} {1}", port, root);
            while (http.IsListening)
            {
                var ctx = http.GetContext();
                try { Answer(ctx); } catch (Exception ex) { Console.WriteLine("error " + ex.Message); Reply(ctx, 500, null); }
                ctx.Response.Close();
            }
        }

        static void Reply(HttpListenerContext ctx, int status, object body, string type = "application/json")
        {
            ctx.Response.StatusCode = status;
            if (body == null) return;
            byte[] bytes = Encoding.UTF8.GetBytes(body as string ?? Json.Serialize(body));
            ctx.Response.ContentType = type;
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
        }

        static string NewId() { return Guid.NewGuid().ToString("N"); }

        static Dictionary<string, object> Item(string dir)
        {
            return new Dictionary<string, object> { { "id", Path.GetFileName(dir) }, { "name", File.ReadAllText(Path.Combine(dir, "name.txt")) } };
        }

        // The folders below dir that stand for items, filtered by "name eq 'x'" when asked.
        static List<Dictionary<string, object>> List(string dir, string filter)
        {
            var items = Directory.GetDirectories(dir).Where(d => File.Exists(Path.Combine(d, "name.txt"))).Select(Item).ToList();
            // Only a filter of exactly the form name eq 'x' is understood, as a whole-string
            // match; any other filter text is ignored and every item is returned, where the
            // service evaluates a fuller OData query syntax.
            var m = Regex.Match(filter ?? "", @"^name eq '(.*)'$");
            return m.Success ? items.Where(i => (string)i["name"] == m.Groups[1].Value).ToList() : items;
        }

        // Adds an item named by the posted {"name": ...}; a name that is taken gives 409, as the service does.
        static void Create(HttpListenerContext ctx, string dir, string body)
        {
            string name = (string)Json.Deserialize<Dictionary<string, object>>(body)["name"];
            if (List(dir, null).Any(i => string.Equals((string)i["name"], name, StringComparison.OrdinalIgnoreCase))) { Reply(ctx, 409, new { error = "name taken" }); return; }
            string created = Path.Combine(dir, NewId());
            Directory.CreateDirectory(created);
            File.WriteAllText(Path.Combine(created, "name.txt"), name);
            Reply(ctx, 201, Item(created));
        }

        static string Find(string id, int depth)
        {
            return Directory.GetDirectories(root, id, SearchOption.AllDirectories)
                .FirstOrDefault(d => d.Substring(root.Length).Split(Path.DirectorySeparatorChar).Length - 1 == depth);
        }

        static void Answer(HttpListenerContext ctx)
        {
            var q = ctx.Request.QueryString;
            string path = ctx.Request.Url.AbsolutePath, method = ctx.Request.HttpMethod.ToUpperInvariant();
            byte[] body;
            using (var ms = new MemoryStream()) { ctx.Request.InputStream.CopyTo(ms); body = ms.ToArray(); }
            Console.WriteLine("{0} {1}", method, path);
            if (path.EndsWith("/oauth20_authorize.srf"))
            {
                string code = NewId();
                Codes.Add(code);
                ctx.Response.Redirect(q["redirect_uri"] + "?code=" + code + "&lc=1033");
                Reply(ctx, 302, null);
                return;
            }
            if (path.EndsWith("/oauth20_desktop.srf")) { Reply(ctx, 200, "<html><body></body></html>", "text/html"); return; }
            if (path.EndsWith("/oauth20_token.srf"))
            {
                bool known = q["grant_type"] == "refresh_token" ? RefreshTokens.Remove(q["refresh_token"] ?? "") : Codes.Remove(q["code"] ?? "");
                if (!known) { Reply(ctx, 400, new { error = "invalid_grant" }); return; }
                string access = NewId(), refresh = NewId();
                // Access tokens are never removed from the set, so each stays valid beyond the
                // expires_in of 3600 seconds it is sent with, unlike the service's tokens.
                AccessTokens.Add(access);
                RefreshTokens.Add(refresh);
                Reply(ctx, 200, new Dictionary<string, object> { { "access_token", access }, { "refresh_token", refresh }, { "token_type", "bearer" }, { "expires_in", "3600" } });
                return;
            }
            string auth = ctx.Request.Headers["Authorization"] ?? "";
            string token = path.EndsWith("/v5.0/me") ? q["access_token"] : auth.StartsWith("Bearer ") ? auth.Substring(7) : null;
            if (token == null || !AccessTokens.Contains(token)) { Reply(ctx, 401, new { error = "unauthorized" }); return; }
            if (path.EndsWith("/v5.0/me")) { Reply(ctx, 200, new Dictionary<string, object> { { "id", "user-" + Environment.UserName }, { "name", Environment.UserName } }); return; }

            string[] parts = path.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries).Skip(2).ToArray();
            string text = Encoding.UTF8.GetString(body);
            if (parts.Length == 1 && parts[0] == "notebooks")
            {
                if (method == "POST") Create(ctx, root, text); else Reply(ctx, 200, new { value = List(root, q["filter"]) });
                return;
            }
            string dir = parts.Length == 3 ? Find(parts[1], parts[0] == "notebooks" ? 1 : parts[0] == "sections" ? 2 : 3) : null;
            if (dir == null) { Reply(ctx, 404, new { error = "not found" }); return; }
            // Here a section's pages can only be posted: a GET of /sections/{id}/pages, which the
            // service answers with the page list, falls through to the 404 below.
            if (parts[2] == "sections")
            {
                if (method == "POST") Create(ctx, dir, text); else Reply(ctx, 200, new { value = List(dir, q["filter"]) });
            }
            else if (parts[2] == "pages" && method == "POST")
            {
                // A new page must come as multipart with a part named Presentation; a plain
                // text/html body, which the service accepts, has no such part and ends in a 500
                // here.
                var form = Multipart(ctx.Request.ContentType, body);
                string page = Path.Combine(dir, NewId());
                Directory.CreateDirectory(page);
                string html = Encoding.UTF8.GetString(form["Presentation"].Item2);
                SaveImages(page, form);
                File.WriteAllText(Path.Combine(page, "page.html"), html);
                Reply(ctx, 201, new Dictionary<string, object> { { "id", Path.GetFileName(page) } });
            }
            else if (parts[2] == "content" && method == "PATCH")
            {
                var form = ctx.Request.ContentType.StartsWith("multipart/") ? Multipart(ctx.Request.ContentType, body) : null;
                string commands = form != null ? Encoding.UTF8.GetString(form["Commands"].Item2) : text;
                string file = Path.Combine(dir, "page.html"), html = File.ReadAllText(file);
                // Only commands whose target is title are applied, as a replace of the title text
                // whatever their action; the service also updates body and element targets.
                foreach (Dictionary<string, object> command in Json.Deserialize<ArrayList>(commands))
                    if ((string)command["target"] == "title")
                        html = Regex.Replace(html, "(<title[^>]*>).*?(</title>)", m => m.Groups[1].Value + (string)command["content"] + m.Groups[2].Value);
                if (form != null) SaveImages(dir, form);
                File.WriteAllText(file, html);
                Reply(ctx, 204, null);
            }
            else if (parts[2] == "content") Reply(ctx, 200, File.ReadAllText(Path.Combine(dir, "page.html")), "text/html");
            else Reply(ctx, 404, new { error = "not found" });
        }

        // Each file part is stored under its part name, with the extension of its content type (image1.png).
        static void SaveImages(string page, Dictionary<string, Tuple<string, byte[]>> form)
        {
            foreach (var part in form.Where(p => p.Value.Item1.StartsWith("image/")))
                File.WriteAllBytes(Path.Combine(page, part.Key + "." + part.Value.Item1.Substring(6)), part.Value.Item2);
        }

        // multipart/form-data: part name -> (content type, body). Lines may end in CRLF or LF.
        static Dictionary<string, Tuple<string, byte[]>> Multipart(string contentType, byte[] body)
        {
            var parts = new Dictionary<string, Tuple<string, byte[]>>();
            byte[] delimiter = Encoding.ASCII.GetBytes("--" + contentType.Substring(contentType.IndexOf("boundary=") + 9));
            int start = IndexOf(body, delimiter, 0);
            while (start >= 0)
            {
                start += delimiter.Length;
                if (start + 1 < body.Length && body[start] == '-' && body[start + 1] == '-') break;
                int next = IndexOf(body, delimiter, start);
                if (next < 0) break;
                int headerEnd = IndexOf(body, new byte[] { 10, 10 }, start), crlfEnd = IndexOf(body, new byte[] { 13, 10, 13, 10 }, start);
                int bodyStart = crlfEnd >= 0 && (headerEnd < 0 || crlfEnd < headerEnd) ? crlfEnd + 4 : headerEnd + 2;
                string headers = Encoding.UTF8.GetString(body, start, bodyStart - start);
                int end = next;
                if (end > bodyStart && body[end - 1] == 10) end--;
                if (end > bodyStart && body[end - 1] == 13) end--;
                string name = Regex.Match(headers, "name=\"([^\"]*)\"").Groups[1].Value;
                string type = Regex.Match(headers, @"Content-type:\s*([^\r\n;]*)", RegexOptions.IgnoreCase).Groups[1].Value.Trim();
                parts[name] = Tuple.Create(type, body.Skip(bodyStart).Take(end - bodyStart).ToArray());
                start = next;
            }
            return parts;
        }

        static int IndexOf(byte[] data, byte[] pattern, int from)
        {
            for (int i = from; i <= data.Length - pattern.Length; i++)
            {
                int j = 0;
                while (j < pattern.Length && data[i + j] == pattern[j]) j++;
                if (j == pattern.Length) return i;
            }
            return -1;
        }
    }
}
