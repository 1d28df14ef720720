// Stand-in for the streaming server that Miralix logs in to and streams through (an outside
// program that can't be had). It listens on 127.0.0.1 only:
//  - HTTP (web port): mintWeb/api/login.php, memberList.php, docReset.php and
//    mintWeb/files/upload.php, answered with the XML that Module_Network.XmlParse reads; login.php
//    takes the login values on its query (a login with the user's photo POSTs the image), and a
//    member must give the stream password that the owner set;
//  - TCP (socket port): frames of a 19-byte header (Cmd at 10, dtSize UInt32 LE at 11) and a
//    payload, relayed between the members of a group as the client's ObvanorSocket expects;
//  - UDP (udp port, when given): the server search. A query "1" is answered with one record of
//    port (8 bytes), name (64), IP (20) and the server type (1 byte), as frmUdpList reads it.
// Usage: StreamServer [webPort] [sockPort] [uploadDir] [udpPort]   (defaults 18080 18081 ./uploads, no UDP)
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Security;
using System.Text;
using System.Threading;

namespace StreamServer
{
    class Member { public string Id = "", Name = "", Img = "", Type = "M"; }

    class Client
    {
        public Socket Sock; public string UserId = "", Group = ""; public bool Owner;
        public int DocsAtLogin; // the group's documents stored before this connection's login; the relay gives it the later ones
        public readonly object SendLock = new object();
        public void Send(byte cmd, byte[] payload)
        {
            payload = payload ?? new byte[0];
            var frame = new byte[19 + payload.Length];
            frame[0] = 2; frame[10] = cmd;
            BitConverter.GetBytes((uint)payload.Length).CopyTo(frame, 11);
            payload.CopyTo(frame, 19);
            lock (SendLock) { try { Sock.Send(frame); } catch (SocketException) { } catch (ObjectDisposedException) { } }
        }
    }

    class Group
    {
        public Client Owner;
        public string OwnerId = "", Password = "";
        public readonly List<Client> Clients = new List<Client>();
        public readonly List<Tuple<string, byte[]>> Docs = new List<Tuple<string, byte[]>>(); // sender, document
        public readonly Dictionary<string, Member> Members = new Dictionary<string, Member>();
    }

    static class Program
    {
        const int HeaderLength = 19, MaxPayload = 64 * 1024 * 1024;
        static readonly Dictionary<string, Group> Groups = new Dictionary<string, Group>();
        static readonly object Gate = new object();
        static int nextCode = 100000001, shareLimit = 3, sockPort;
        static string uploadDir;

        static void Main(string[] args)
        {
            int webPort = args.Length > 0 ? int.Parse(args[0]) : 18080;
            sockPort = args.Length > 1 ? int.Parse(args[1]) : 18081;
            uploadDir = Path.GetFullPath(args.Length > 2 ? args[2] : "uploads");
            Directory.CreateDirectory(uploadDir);
            var listener = new TcpListener(IPAddress.Loopback, sockPort);
            listener.Start();
            new Thread(() => { while (true) { var s = listener.AcceptSocket(); new Thread(() => Serve(s)) { IsBackground = true }.Start(); } }) { IsBackground = true }.Start();
            if (args.Length > 3) new Thread(() => AnswerSearch(int.Parse(args[3]), webPort)) { IsBackground = true }.Start();
            var http = new HttpListener();
            http.Prefixes.Add("http://127.0.0.1:" + webPort + "/");
            http.Start();
            Console.WriteLine("StreamServer web 127.0.0.1:{0} socket 127.0.0.1:{1}", webPort, sockPort);
            while (http.IsListening)
            {
                var ctx = http.GetContext();
                try { Answer(ctx); } catch (Exception ex) { Console.WriteLine("web error " + ex.Message); }
                ctx.Response.Close();
            }
        }

        static void AnswerSearch(int udpPort, int webPort)
        {
            var udp = new UdpClient(new IPEndPoint(IPAddress.Loopback, udpPort));
            var record = new byte[93];
            Encoding.ASCII.GetBytes(webPort.ToString()).CopyTo(record, 0);
            Encoding.UTF8.GetBytes("StreamServer").CopyTo(record, 8);
            Encoding.ASCII.GetBytes("127.0.0.1").CopyTo(record, 72);
            record[92] = 1;
            while (true)
            {
                var from = new IPEndPoint(IPAddress.Any, 0);
                if (Encoding.ASCII.GetString(udp.Receive(ref from)) == "1") udp.Send(record, record.Length, from);
            }
        }

        static string X(string s) { return SecurityElement.Escape(s ?? ""); }

        static void Answer(HttpListenerContext ctx)
        {
            var q = ctx.Request.QueryString;
            string path = ctx.Request.Url.AbsolutePath, xml;
            if (path.EndsWith("/login.php"))
            {
                string code = q["mc"] ?? "", id = q["usrid"] ?? "", img = q["img"];
                // The login with a photo (a POST of the image) names no type: it is the owner's when it
                // opens a new group or when its user made the group.
                if (ctx.Request.HttpMethod == "POST")
                {
                    img = "http://127.0.0.1:" + ctx.Request.Url.Port + "/files/" + Guid.NewGuid().ToString("N") + ".upload";
                    File.WriteAllBytes(Path.Combine(uploadDir, Path.GetFileName(img)), FilePart(ctx.Request));
                }
                lock (Gate)
                {
                    Group g;
                    Groups.TryGetValue(code, out g);
                    bool owner = q["type"] == null ? code == "" || (g != null && g.OwnerId == id) : q["type"] == "100";
                    if (owner && string.IsNullOrEmpty(code)) code = (nextCode++).ToString();
                    if (string.IsNullOrEmpty(id)) xml = "<mint><rtn>Err_NotEnoughParam</rtn></mint>";
                    else if (g == null && !owner) xml = "<mint><rtn>Err_WrongMeetingCode</rtn></mint>";
                    else if (!owner && (q["pw"] ?? "") != g.Password) xml = "<mint><rtn>Err_WrongMeetingPw</rtn></mint>";
                    else
                    {
                        if (g == null) Groups[code] = g = new Group();
                        // The owner sets the stream's password; a member must give the same one.
                        if (owner) { g.OwnerId = id; g.Password = q["pw"] ?? ""; }
                        if (!owner && g.Members.Count(m => m.Value.Type != "O" && m.Key != id) >= shareLimit)
                            xml = "<mint><rtn>Err_FullUsrConnected</rtn></mint>";
                        else
                        {
                            g.Members[id] = new Member { Id = id, Name = q["usrname"], Img = img, Type = owner ? "O" : "M" };
                            xml = string.Format("<mint><rtn>ok</rtn><code>{0}</code><cookie>{1}</cookie><img>{2}</img><SharingLimit>{3}</SharingLimit><FIN>N</FIN></mint>" +
                                "<meetinginfo><code>{0}</code><cookie>{1}</cookie><img>{2}</img><SharingLimit>{3}</SharingLimit></meetinginfo>" +
                                "<localSvrInfo><ip>127.0.0.1</ip><port>{4}</port></localSvrInfo>", X(code), X(Guid.NewGuid().ToString("N")), X(img), shareLimit, sockPort);
                        }
                    }
                }
            }
            else if (path.EndsWith("/memberList.php"))
            {
                var sb = new StringBuilder("<mint><rtn>ok</rtn></mint>");
                lock (Gate)
                {
                    Group g;
                    if (Groups.TryGetValue(q["grupid"] ?? "", out g))
                        foreach (var m in g.Members.Values)
                            if (g.Clients.Any(c => c.UserId == m.Id))
                                sb.AppendFormat("<usrinfo><usrid>{0}</usrid><usrname>{1}</usrname><usrimgpath>{2}</usrimgpath><usrtype>{3}</usrtype></usrinfo>", X(m.Id), X(m.Name), X(m.Img), m.Type);
                }
                xml = sb.ToString();
            }
            else if (path.EndsWith("/docReset.php"))
            {
                lock (Gate) { Group g; if (Groups.TryGetValue(q["mc"] ?? "", out g)) g.Docs.Clear(); }
                xml = "<mint><rtn>ok</rtn></mint>";
            }
            else if (path.EndsWith("/upload.php"))
            {
                string name = Guid.NewGuid().ToString("N") + ".upload", file = Path.Combine(uploadDir, name);
                File.WriteAllBytes(file, FilePart(ctx.Request));
                xml = "<mint><rtn>ok</rtn><path>" + X("http://127.0.0.1:" + ctx.Request.Url.Port + "/files/" + name) + "</path></mint>";
            }
            else if (path.StartsWith("/files/") && File.Exists(Path.Combine(uploadDir, Path.GetFileName(path))))
            {
                var bytes = File.ReadAllBytes(Path.Combine(uploadDir, Path.GetFileName(path)));
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                return;
            }
            else { ctx.Response.StatusCode = 404; return; }
            var body = Encoding.UTF8.GetBytes("<root>" + xml + "</root>");
            ctx.Response.ContentType = "text/xml";
            ctx.Response.OutputStream.Write(body, 0, body.Length);
        }

        // The file of a multipart/form-data upload: the bytes after the head of the part that names
        // a filename, up to the next boundary.
        static byte[] FilePart(HttpListenerRequest req)
        {
            var body = new MemoryStream();
            req.InputStream.CopyTo(body);
            var raw = body.ToArray();
            var text = Encoding.GetEncoding(28591).GetString(raw); // one char a byte
            int at = req.ContentType.IndexOf("boundary=");
            if (at < 0) return raw;
            string boundary = "\r\n--" + req.ContentType.Substring(at + 9).Trim('"');
            int part = text.IndexOf("filename=");
            int start = part < 0 ? -1 : text.IndexOf("\r\n\r\n", part);
            if (start < 0) return raw;
            start += 4;
            int end = text.IndexOf(boundary, start);
            return raw.Skip(start).Take((end < 0 ? raw.Length : end) - start).ToArray();
        }

        static string Text(byte[] b, int offset) { return Encoding.UTF8.GetString(b, offset, Math.Min(40, b.Length - offset)).TrimEnd('\0'); }

        static bool ReadAll(Socket s, byte[] buf)
        {
            for (int got = 0; got < buf.Length;)
            {
                int n = s.Receive(buf, got, buf.Length - got, SocketFlags.None);
                if (n <= 0) return false;
                got += n;
            }
            return true;
        }

        static void Serve(Socket sock)
        {
            var me = new Client { Sock = sock };
            me.Send(0, null);
            try
            {
                var header = new byte[HeaderLength];
                while (ReadAll(sock, header))
                {
                    uint size = BitConverter.ToUInt32(header, 11);
                    if (size > MaxPayload) break;
                    var payload = new byte[size];
                    if (!ReadAll(sock, payload)) break;
                    lock (Gate) Handle(me, header[10], payload);
                }
            }
            catch (SocketException) { }
            lock (Gate) Leave(me);
            sock.Close();
        }

        static Client Find(Group g, string id) { return g.Clients.FirstOrDefault(c => c.UserId == id); }

        static void Handle(Client me, byte cmd, byte[] p)
        {
            Group g = null;
            if (me.Group != "") Groups.TryGetValue(me.Group, out g);
            switch (cmd)
            {
                case 21: // login: usrId(40) grupId(40) grupPW(40) type
                    if (p.Length < 121) return;
                    me.UserId = Text(p, 0); me.Group = Text(p, 40); me.Owner = p[120] == 0;
                    if (!Groups.TryGetValue(me.Group, out g) || (!me.Owner && g.Owner == null)) { me.Send(17, null); return; }
                    var old = Find(g, me.UserId);
                    if (old != null) { old.Send(160, null); g.Clients.Remove(old); }
                    g.Clients.Add(me);
                    me.DocsAtLogin = g.Docs.Count;
                    if (me.Owner) { g.Owner = me; me.Send(19, p); }
                    else g.Owner.Send(18, p);
                    break;
                case 19: // the owner's answer to a join: the joiner's login
                    if (g != null && me.Owner && p.Length >= 40) { var c = Find(g, Text(p, 0)); if (c != null) c.Send(19, p); }
                    break;
                case 1: me.Send(1, null); break;
                case 48:
                    if (g == null || p.Length < 4) return;
                    g.Docs.Add(Tuple.Create(me.UserId, p));
                    foreach (var c in g.Clients) if (c != me) c.Send(48, p);
                    var ack = new byte[8]; Array.Copy(p, 0, ack, 0, 4);
                    me.Send(58, ack);
                    break;
                case 50: // doc ready: what the relay would have given this member before its login, after the given count
                    if (g == null) return;
                    var others = g.Docs.Take(me.DocsAtLogin).Where(d => d.Item1 != me.UserId).Select(d => d.Item2).ToList();
                    int from = p.Length >= 4 ? (int)Math.Min(BitConverter.ToUInt32(p, 0), (uint)others.Count) : 0;
                    for (int i = from; i < others.Count; i++) me.Send(48, others[i]);
                    break;
                case 42: case 64: case 160: // to one user, named first in the payload
                    if (g != null && p.Length >= 40) { var c = Find(g, Text(p, 0)); if (c != null) c.Send(cmd, p); }
                    break;
                case 43:
                    if (g != null) foreach (var c in g.Clients) if (c != me) c.Send(43, p);
                    break;
                case 63:
                    if (g != null) g.Docs.Clear();
                    break;
            }
        }

        static void Leave(Client me)
        {
            Group g;
            if (me.Group == "" || !Groups.TryGetValue(me.Group, out g) || !g.Clients.Remove(me)) return;
            var id = new byte[40];
            Encoding.UTF8.GetBytes(me.UserId).CopyTo(id, 0);
            foreach (var c in g.Clients) c.Send(me.Owner ? (byte)30 : (byte)31, id);
            if (me.Owner) g.Owner = null;
        }
    }
}
