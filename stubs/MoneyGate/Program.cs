// Stand-in for the head-office MoneyGate SOAP service (MoneyGate/Service.asmx) that 003_JalraRia reaches
// through its proxy MoneyGate/MoneyGate.vb. It listens on 127.0.0.1 only, serves the head-office data kept
// in a data folder (one XML file per section, see README), checks the user and site key of each call,
// filters what it sends by day, round, venue and machine, and stores each upload under <data>/received.
// Errors are answered the way the client reads them: a payload holding ERRORE, never a SOAP fault.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml;

namespace MoneyGate
{
    static class Program
    {
        const string SoapNs = "http://schemas.xmlsoap.org/soap/envelope/";
        const string ServiceNs = "http://tempuri.org/";
        static readonly string[] Operations = { "WsTime", "GetASO", "GetWork", "SendWork", "SendWorkComplete",
            "GetLocale", "GetLocaleInfo", "GetInterventiApparecchio", "GetContatoriPrometeo" };
        static string dataPath;
        // Remote readings asked for and not yet answered, by venue and machine code: the request number.
        static readonly Dictionary<string, int> readingsAsked = new Dictionary<string, int>();
        static int lastReadingRequest;

        static int Main(string[] args)
        {
            if (args.Length < 1 || !Directory.Exists(args[0]))
            {
                Console.Error.WriteLine("usage: mono MoneyGate.exe <data folder> [port, default 8731]");
                return 2;
            }
            dataPath = args[0];
            int port = args.Length > 1 ? int.Parse(args[1]) : 8731;
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("MoneyGate stand-in at http://127.0.0.1:" + port + "/MoneyGate/Service.asmx, data in " + Path.GetFullPath(dataPath));
            while (true) Serve(listener.GetContext());
        }

        /// <summary>
        /// Main's loop calls this for one request at a time, so readingsAsked and
        /// lastReadingRequest are never touched concurrently. ASP.NET can run .asmx calls in
        /// parallel.
        /// </summary>
        static void Serve(HttpListenerContext context)
        {
            var response = context.Response;
            try
            {
                // Only POST reaches the operations here. An ASP.NET .asmx service also answers GET
                // on this path, giving a help page and, with ?WSDL, its service description. This
                // stub answers both with 404.
                if (context.Request.HttpMethod != "POST" || !context.Request.Url.AbsolutePath.EndsWith("/MoneyGate/Service.asmx", StringComparison.OrdinalIgnoreCase))
                {
                    response.StatusCode = 404;
                    return;
                }
                var request = new XmlDocument { XmlResolver = null };
                request.Load(context.Request.InputStream);
                var ns = new XmlNamespaceManager(request.NameTable);
                ns.AddNamespace("soap", SoapNs);
                // The operation is taken from the name of the first element in the Body. The
                // SOAPAction header, which ASP.NET routes on by default, is not read. Only the
                // SOAP 1.1 envelope namespace is matched, so a SOAP 1.2 request finds no element
                // and ends in the 400 below.
                var call = (XmlElement)request.SelectSingleNode("/soap:Envelope/soap:Body/*", ns);
                // A parameter the proxy sends as Nothing is left out of the request; it reads as "".
                var args = call.ChildNodes.OfType<XmlElement>().ToDictionary(e => e.LocalName, e => e.InnerText);
                XmlElement payload;
                try { payload = Answer(call.LocalName, args); }
                catch (Exception ex) { payload = Error(ex.Message); }
                var error = payload.SelectSingleNode("ERRORE");
                Console.WriteLine(DateTime.Now.ToString("HH:mm:ss") + " " + call.LocalName + " " + Arg(args, "UsrName") + (error == null ? " OK" : " ERRORE " + error.InnerText));
                Reply(response, call.LocalName, payload);
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex.Message);
                // A request that cannot be read or dispatched gets an empty 400 response. An .asmx
                // service answers such a request with status 500 and a SOAP fault.
                response.StatusCode = 400;
            }
            finally { response.Close(); }
        }

        // The proxy hands the caller the first element inside <OpResult>; xmlns="" keeps its names unqualified.
        static void Reply(HttpListenerResponse response, string operation, XmlElement payload)
        {
            var body = new MemoryStream();
            using (var w = XmlWriter.Create(body, new XmlWriterSettings { Encoding = new UTF8Encoding(false) }))
            {
                w.WriteStartElement("soap", "Envelope", SoapNs);
                w.WriteStartElement("soap", "Body", SoapNs);
                w.WriteStartElement(operation + "Response", ServiceNs);
                w.WriteStartElement(operation + "Result", ServiceNs);
                payload.WriteTo(w);
                w.WriteEndDocument();
            }
            response.ContentType = "text/xml; charset=utf-8";
            response.ContentLength64 = body.Length;
            body.WriteTo(response.OutputStream);
        }

        static XmlElement Answer(string operation, Dictionary<string, string> args)
        {
            if (!Operations.Contains(operation)) return Error("Operazione non supportata: " + operation);
            var doc = new XmlDocument();
            if (operation == "WsTime")
            {
                var time = Root(doc, "RISPOSTA");
                Add(time, "TIME", DateTime.Now.ToString("yyyyMMddHHmm"));
                Add(time, "BUILD", "MoneyGate stand-in " + typeof(Program).Assembly.GetName().Version);
                return time;
            }
            var param = Load("PARAM");
            var user = Items(param, "PARAM/US/USI").FirstOrDefault(u => Value(u, "REMID") == Arg(args, "UsrName") && Value(u, "REMPWD") == Arg(args, "Pin"));
            if (user == null || !Items(param, "PARAM/GW/GWI").Any(g => Value(g, "SKEY") == Arg(args, "SiteKey")))
                return Error("Utente, password o site key non validi");
            switch (operation)
            {
                case "GetASO": return GetAso(doc, param, user, Arg(args, "Giorno"));
                case "GetWork": return GetWork(doc, param, Arg(args, "GiriSelezionati"));
                case "SendWork":
                case "SendWorkComplete": return Store(doc, operation, args);
                case "GetLocale": return GetLocale(doc, Arg(args, "IdLocale"));
                case "GetLocaleInfo": return GetLocaleInfo(doc, Arg(args, "NomeLocale"));
                case "GetInterventiApparecchio": return GetInterventi(doc, Arg(args, "CodiceOggetto"), Arg(args, "TipoOggettoDesc"));
                default: return GetContatori(doc, Arg(args, "IdLocale"), Arg(args, "CodeId"));
            }
        }

        // The day's package: parameters, the user's rounds for that day, their venues with faults,
        // moves and to-dos, the warehouse, the maintenance history of the machines sent, the print
        // templates and the head office's messages.
        static XmlElement GetAso(XmlDocument doc, XmlDocument param, XmlNode user, string day)
        {
            var aso = Root(doc, "ASO");
            Add(aso, "SESSIONCODE", Value(user, "REMID") + "-" + DateTime.Now.ToString("yyyyMMddHHmmss"));
            foreach (var name in new[] { "AUTH", "ST" })
                if (user.SelectSingleNode(name) != null) Add(aso, name, Value(user, name));
            Copy(aso, param.DocumentElement);
            var rounds = Items(param, "PARAM/GR/GRI").Where(g => string.Equals(Value(g, "GIORNO"), day, StringComparison.OrdinalIgnoreCase) && Value(g, "ESATTORE") == Value(user, "ID")).ToList();
            var gl = Add(aso, "GL");
            foreach (var round in rounds) Add(Add(gl, "GLI"), "ID", Value(round, "ID"));
            var venues = VenuesOf(rounds);
            AddWork(aso, venues);
            var todos = Add(aso, "TD");
            foreach (var todo in Items(Load("TD"), "TD/TDI").Where(t => venues.Contains(Value(t, "IDLOC")))) Copy(todos, todo);
            var locali = Add(aso, "LOCALI");
            foreach (var venue in Items(Load("LOCALI"), "LOCALI/L").Where(l => venues.Contains(Value(l, "ID")))) Copy(locali, venue);
            var magaz = Load("MAGAZ");
            if (magaz != null) Copy(aso, magaz.DocumentElement);
            var machines = new HashSet<string>(Items(locali, "L/APP/A").Select(a => Value(a, "ID") + "|" + Value(a, "CAT")));
            var man = Add(Add(aso, "MANUT"), "MAN");
            foreach (var item in Items(Load("MANUT"), "MANUT/MAN/MANI").Where(i => machines.Contains(Value(i, "IDAPP") + "|" + Value(i, "CAT")))) Copy(man, item);
            var templates = Load("TEMPLATE");
            if (templates != null) Copy(aso, templates.DocumentElement);
            var messages = Load("MSG");
            if (messages != null) Copy(aso, messages.DocumentElement);
            return aso;
        }

        // Faults and moves of the rounds the device has loaded (a comma list of round IDs).
        static XmlElement GetWork(XmlDocument doc, XmlDocument param, string roundIds)
        {
            var ids = roundIds.Split(',').Select(s => s.Trim()).ToList();
            var work = Root(doc, "WORK");
            AddWork(work, VenuesOf(Items(param, "PARAM/GR/GRI").Where(g => ids.Contains(Value(g, "ID")))));
            return work;
        }

        // Adds the faults at the venues and the moves that touch them; a venue at the other end of a
        // move is added to the set, since the device looks up every venue a move names.
        static void AddWork(XmlElement parent, HashSet<string> venues)
        {
            var gu = Add(Add(parent, "GUASTI"), "GU");
            foreach (var fault in Items(Load("GUASTI"), "GUASTI/GU/GUI").Where(f => venues.Contains(Value(f, "IDL")))) Copy(gu, fault);
            var sp = Add(Add(parent, "MOVE"), "SP");
            var moves = Items(Load("MOVE"), "MOVE/SP/SPI").Where(m => MoveVenues(m).Any(venues.Contains)).ToList();
            foreach (var move in moves) Copy(sp, move);
            foreach (var move in moves) venues.UnionWith(MoveVenues(move));
        }

        // A move end of type "1" is a venue, as the device's import reads it.
        static IEnumerable<string> MoveVenues(XmlNode move)
        {
            if (Value(move, "FROMTP") == "1") yield return Value(move, "FROMID");
            if (Value(move, "TOTP") == "1") yield return Value(move, "TOID");
        }

        static HashSet<string> VenuesOf(IEnumerable<XmlNode> rounds)
        {
            return new HashSet<string>(rounds.SelectMany(g => Value(g, "IDSLOC").Split(',')).Select(s => s.Trim()).Where(s => s != ""));
        }

        static XmlElement GetLocale(XmlDocument doc, string id)
        {
            var venue = Venue(id);
            if (venue == null) return Error("Locale non trovato: " + id);
            var answer = Root(doc, "RISPOSTA");
            Copy(Add(answer, "LOCALI"), venue);
            return answer;
        }

        static XmlElement GetLocaleInfo(XmlDocument doc, string name)
        {
            var answer = Root(doc, "RISPOSTA");
            var list = Add(answer, "LOCLST");
            foreach (var venue in Items(Load("LOCALI"), "LOCALI/L").Where(l => Value(l, "NOME").IndexOf(name.Trim(), StringComparison.OrdinalIgnoreCase) >= 0))
            {
                var row = Add(list, "LL");
                Add(row, "ID", Value(venue, "ID"));
                Add(row, "NOME", Value(venue, "NOME"));
                Add(row, "IND", Value(venue, "IND"));
                Add(row, "LOC", Value(venue, "LOCALIITA"));
            }
            return answer;
        }

        static XmlElement GetInterventi(XmlDocument doc, string machineId, string category)
        {
            var answer = Root(doc, "RISPOSTA");
            var man = Add(Add(answer, "MANUT"), "MAN");
            foreach (var item in Items(Load("MANUT"), "MANUT/MAN/MANI").Where(i => Value(i, "IDAPP") == machineId.Trim() && Value(i, "CAT") == category)) Copy(man, item);
            return answer;
        }

        // A remote reading of the venue's machines (all, or the one whose IDENT is CodeId): the first
        // poll opens a request, the next one answers it with the readings in CONTATORI.xml.
        static XmlElement GetContatori(XmlDocument doc, string venueId, string codeId)
        {
            var answer = Root(doc, "RISPOSTA");
            var venue = Venue(venueId);
            var codes = venue == null ? new List<string>() : Items(venue, "APP/A").Select(a => Value(a, "IDENT")).Where(c => c != "" && (codeId == "" || c == codeId)).ToList();
            var readings = Items(Load("CONTATORI"), "CONTATORI/RQI").Where(r => codes.Contains(Value(r, "CODEID"))).ToList();
            if (readings.Count == 0)
            {
                Add(answer, "WFS", "ERROR");
                Add(answer, "ERRFLUSSO", venue == null ? "Locale non trovato: " + venueId : "Nessun contatore di rete per il locale");
                return answer;
            }
            string key = venueId + "|" + codeId;
            int request;
            bool done = readingsAsked.TryGetValue(key, out request);
            if (done) readingsAsked.Remove(key);
            else readingsAsked[key] = request = ++lastReadingRequest;
            Add(answer, "STATUS", done ? "Lettura completata" : "Richiesta inviata");
            Add(answer, "WFS", done ? "COMPLETED" : "RUNNING");
            var rq = Add(answer, "RQ");
            foreach (var reading in readings)
            {
                var row = Add(rq, "RQI");
                Add(row, "CODEID", Value(reading, "CODEID"));
                Add(row, "STATUS", done ? "OK" : "In attesa");
                if (!done) continue;
                Add(row, "CNIN", Value(reading, "CNIN"));
                Add(row, "CNOUT", Value(reading, "CNOUT"));
                Add(row, "PROG_RICHIESTA", request.ToString());
            }
            return answer;
        }

        // Keeps the upload as received/<n>_<operation>.xml: UPLOAD holding the work and detail documents.
        // Work that is not XML is refused, so the device keeps its data and sends it again.
        static XmlElement Store(XmlDocument doc, string operation, Dictionary<string, string> args)
        {
            var upload = Root(doc, "UPLOAD");
            upload.SetAttribute("OP", operation);
            upload.SetAttribute("USR", Arg(args, "UsrName"));
            upload.SetAttribute("SESSIONCODE", Arg(args, "SessionCode"));
            upload.SetAttribute("TIME", DateTime.Now.ToString("yyyyMMddHHmmss"));
            foreach (var part in new[] { "MyWork", "MyDtl" })
            {
                if (Arg(args, part).Trim() == "") continue;
                var sent = new XmlDocument { XmlResolver = null };
                try { sent.LoadXml(Arg(args, part)); }
                catch (XmlException ex) { return Error("Dati non validi (" + part + "): " + ex.Message); }
                Copy(upload, sent.DocumentElement);
            }
            var folder = Directory.CreateDirectory(Path.Combine(dataPath, "received"));
            int number = folder.GetFiles("*.xml").Length + 1;
            doc.Save(Path.Combine(folder.FullName, number.ToString("0000") + "_" + operation + ".xml"));
            var answer = new XmlDocument();
            var ok = Root(answer, "RISPOSTA");
            Add(ok, "ESITO", "OK");
            Add(ok, "RICEVUTO", number.ToString());
            return ok;
        }

        static XmlNode Venue(string id)
        {
            return Items(Load("LOCALI"), "LOCALI/L").FirstOrDefault(l => Value(l, "ID") == id.Trim());
        }

        static XmlElement Error(string message)
        {
            var answer = Root(new XmlDocument(), "RISPOSTA");
            Add(answer, "ERRORE", message);
            return answer;
        }

        // <data>/<NAME>.xml, read on every call so edits to the data apply at once; null when absent.
        static XmlDocument Load(string name)
        {
            string file = Path.Combine(dataPath, name + ".xml");
            if (!File.Exists(file)) return null;
            var doc = new XmlDocument { XmlResolver = null };
            doc.Load(file);
            return doc;
        }

        static IEnumerable<XmlNode> Items(XmlNode node, string path)
        {
            return node == null ? Enumerable.Empty<XmlNode>() : node.SelectNodes(path).Cast<XmlNode>();
        }

        static string Value(XmlNode node, string path)
        {
            var found = node.SelectSingleNode(path);
            return found == null ? "" : found.InnerText.Trim();
        }

        static string Arg(Dictionary<string, string> args, string name)
        {
            string value;
            return args.TryGetValue(name, out value) ? value : "";
        }

        static XmlElement Root(XmlDocument doc, string name)
        {
            return (XmlElement)doc.AppendChild(doc.CreateElement(name));
        }

        static XmlElement Add(XmlElement parent, string name, string text = null)
        {
            var element = (XmlElement)parent.AppendChild(parent.OwnerDocument.CreateElement(name));
            if (text != null) element.InnerText = text;
            return element;
        }

        static void Copy(XmlElement parent, XmlNode node)
        {
            parent.AppendChild(parent.OwnerDocument.ImportNode(node, true));
        }
    }
}
