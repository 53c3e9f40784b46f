// Stand-in for the wholesaler's SOAP web service (de.pcbis.ws, version 1.8), not the real service:
// a small HTTP server on 127.0.0.1 that the program reaches through its http_proxy setting. It
// answers checkVersion, login, logout, titelSucheLesen (over katalog.json beside this program, sorted
// by Sortierfeld) and quickOla (orders are appended to <data>/bestellungen.txt). Login is a plain
// sign-in stand-in: any VKN, user and password get a new session.
// Usage: dotnet KnvStub.dll <port> <data folder>
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.Json;
using System.Xml.Linq;

static class Program
{
    const string Version = "1.8";
    static readonly XNamespace Ns = "http://ws.pcbis.de/";
    static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
    static readonly XNamespace Xsi = "http://www.w3.org/2001/XMLSchema-instance";
    static readonly HashSet<string> Sessions = new();
    static List<Dictionary<string, JsonElement>> Katalog;
    static string Bestellungen;
    static int auftrag;

    static void Main(string[] args)
    {
        Katalog = JsonSerializer.Deserialize<List<Dictionary<string, JsonElement>>>(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "katalog.json")));
        Directory.CreateDirectory(args[1]);
        Bestellungen = Path.Combine(args[1], "bestellungen.txt");
        var listener = new TcpListener(IPAddress.Loopback, int.Parse(args[0]));
        listener.Start();
        Console.WriteLine($"web-service stand-in listening on 127.0.0.1:{args[0]}");
        while (true)
        {
            var c = listener.AcceptTcpClient();
            new Thread(() => Serve(c)) { IsBackground = true }.Start();
        }
    }

    static void Serve(TcpClient c)
    {
        using var _ = c;
        var s = c.GetStream();
        try
        {
            while (true)
            {
                var head = ReadLine(s);
                if (string.IsNullOrEmpty(head)) return;
                var headers = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                for (string l; (l = ReadLine(s)) != "";)
                {
                    int i = l.IndexOf(':');
                    headers[l[..i].Trim()] = l[(i + 1)..].Trim();
                }
                if (headers.TryGetValue("Expect", out var e) && e.StartsWith("100")) Write(s, "HTTP/1.1 100 Continue\r\n\r\n");
                byte[] body;
                if (headers.TryGetValue("Transfer-Encoding", out var te) && te.Contains("chunked"))
                {
                    var ms = new MemoryStream();
                    for (int n; (n = Convert.ToInt32(ReadLine(s).Split(';')[0], 16)) > 0; ReadLine(s)) ms.Write(ReadBytes(s, n));
                    ReadLine(s);
                    body = ms.ToArray();
                }
                else body = ReadBytes(s, int.Parse(headers.GetValueOrDefault("Content-Length", "0")));
                int status = 200;
                XElement answer;
                try { answer = Answer(XDocument.Parse(Encoding.UTF8.GetString(body)).Root.Element(Soap + "Body").Elements().First()); }
                catch (Exception ex)
                {
                    status = 500;
                    answer = new XElement(Soap + "Fault", new XElement("faultcode", "soap:Server"), new XElement("faultstring", ex.Message));
                }
                var xml = Encoding.UTF8.GetBytes(new XDocument(new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap), new XAttribute(XNamespace.Xmlns + "ns", Ns), new XElement(Soap + "Body", answer))).ToString(SaveOptions.DisableFormatting));
                Write(s, $"HTTP/1.1 {status} {(status == 200 ? "OK" : "Internal Server Error")}\r\nContent-Type: text/xml; charset=utf-8\r\nContent-Length: {xml.Length}\r\n\r\n");
                s.Write(xml);
            }
        }
        catch (IOException) { }
    }

    static XElement Answer(XElement req)
    {
        var p = req.Element("parameter");
        switch (req.Name.LocalName)
        {
            case "checkVersion":
                return new XElement(Ns + "checkVersionResponse", req.Value == Version ? "0" : "1");
            case "login":
            {
                var id = Guid.NewGuid().ToString("N");
                lock (Sessions) Sessions.Add(id);
                return new XElement(Ns + "loginResponse", new XElement("parameter", new XElement("SessionID", id)));
            }
            case "logout":
                lock (Sessions) Sessions.Remove(Session(p));
                return new XElement(Ns + "logoutResponse");
            case "titelSucheLesen":
                return TitelSucheLesen(p);
            case "quickOla":
                return QuickOla(p);
            default:
                throw new InvalidOperationException("unknown operation " + req.Name.LocalName);
        }
    }

    static string Session(XElement p)
    {
        var id = (string)p?.Element("SessionID");
        lock (Sessions) if (id == null || !Sessions.Contains(id)) throw new InvalidOperationException("unknown or ended session");
        return id;
    }

    static string Feld(Dictionary<string, JsonElement> t, string name) => t[name].ToString();

    // Every term given applies: ISBN exactly (10 or 13 digits, hyphens ignored), author and title
    // from the left, ignoring case. Nil terms are skipped.
    static bool Passt(Dictionary<string, JsonElement> t, XElement term)
    {
        var wert = ((string)term.Attribute("Suchwert") ?? "").Trim();
        switch ((string)term.Attribute("Suchfeld"))
        {
            case "ISBN":
                wert = wert.Replace("-", "");
                return wert == Feld(t, "EAN") || wert.Equals(Feld(t, "ISBN"), StringComparison.OrdinalIgnoreCase);
            case "Autor": case "AutorPhonetisch":
                return Feld(t, "Autor").StartsWith(wert, StringComparison.OrdinalIgnoreCase);
            case "Titel":
                return Feld(t, "Titel").StartsWith(wert, StringComparison.OrdinalIgnoreCase);
            default:
                throw new InvalidOperationException("unknown search field " + (string)term.Attribute("Suchfeld"));
        }
    }

    static XElement TitelSucheLesen(XElement p)
    {
        var id = Session(p);
        var terms = p.Elements("Suchangabe").Where(x => (string)x.Attribute(Xsi + "nil") != "true").ToList();
        var treffer = Katalog.Where(t => terms.All(term => Passt(t, term))).ToList();
        // Sortierfeld orders the hits ascending (Sortierrichtung "Vor", the one direction there is).
        var sortierfeld = (string)p.Element("Sortierfeld");
        if (!string.IsNullOrEmpty(sortierfeld))
            treffer = treffer.OrderBy(t => Feld(t, sortierfeld == "ISBN" ? "EAN" : sortierfeld == "Titel" ? "Titel" : "Autor"), StringComparer.OrdinalIgnoreCase).ToList();
        int von = Math.Max(1, (int?)p.Element("SatzVon") ?? 1), bis = Math.Min(treffer.Count, (int?)p.Element("SatzBis") ?? treffer.Count);
        var saetze = treffer.Skip(von - 1).Take(Math.Max(0, bis - von + 1)).Select(t => new XElement("Dokumente",
            new XElement("LangKNOKVXML", new XElement("TITEL", new XElement("BAND",
                new XElement("EAN", Feld(t, "EAN")),
                new XElement("AutorSachtitel", Feld(t, "Autor") + ": " + Feld(t, "Titel")),
                new XElement("Titelnr", Feld(t, "Titelnr")),
                new[] { "Einband", "Erschjahr", "Gewicht", "Mwstknz", "PreisEurD", "WG", "Verlag" }.Select(f => new XElement(f, Feld(t, f))))))));
        return new XElement(Ns + "titelSucheLesenResponse", new XElement("parameter",
            new XElement("SessionID", id),
            new XElement("Ergebnis", new XElement("Treffer", treffer.Count)),
            new XElement("Saetze", saetze)));
    }

    static XElement QuickOla(XElement p)
    {
        var isbn = ((string)p.Element("Bestellnummer")?.Element("ISBN") ?? "").Replace("-", "");
        int menge = (int?)p.Element("Menge") ?? 0;
        var titel = Katalog.FirstOrDefault(t => isbn == Feld(t, "EAN") || isbn == Feld(t, "ISBN"));
        int lieferbar = titel == null ? 0 : Math.Min(menge, titel["Lieferbar"].GetInt32());
        var nr = "AU" + Interlocked.Increment(ref auftrag).ToString("D6");
        lock (Bestellungen) File.AppendAllText(Bestellungen, $"{nr}\t{(string)p.Element("VKN")}\t{isbn}\t{menge}\t{lieferbar}\n");
        return new XElement(Ns + "quickOlaResponse", new XElement("parameter",
            new XElement("WSVersion", Version),
            new XElement("Bestellnummer", new XElement("ISBN", isbn)),
            new XElement("Bestellmenge", menge),
            new XElement("Lieferbaremenge", lieferbar),
            new XElement("Auftragsnummer", nr)));
    }

    static string ReadLine(Stream s)
    {
        var sb = new StringBuilder();
        for (int b; (b = s.ReadByte()) >= 0 && b != '\n';) if (b != '\r') sb.Append((char)b);
        return sb.ToString();
    }

    static byte[] ReadBytes(Stream s, int n)
    {
        var buf = new byte[n];
        s.ReadExactly(buf);
        return buf;
    }

    static void Write(Stream s, string text) => s.Write(Encoding.ASCII.GetBytes(text));
}
