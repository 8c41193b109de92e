// Stand-in for the TicketBAI e-invoice gateway that the restaurant back end calls at Rservice.appSetting.TicketBAI_API
// (the code's own default is an outside address). It serves HTTP JSON on 127.0.0.1 and reads the requests in the two
// shapes the back end sends them (NewTicketBAI and its follow-ups; 导出TicketBAI and its follow-ups):
//   POST /factura/alta               registers an invoice: numbers it per issuer (titular.nif) and series ("F" with a
//                                    recipient, "T" simplified), works out its VAT lines (ivas) and total from its details,
//                                    chains its huella (SHA-256 over the previous invoice's huella and this invoice) and
//                                    makes its TBAI code (CRC-8 checked) and QR link
//   POST /factura/datos              finds a registered invoice (by series, number and date, or by an invoice ID: series
//                                    and the order's time, the first invoice of the series issued from then on)
//   POST /factura/anulacion          cancels one (by series and number, or the latest to that recipient with that total)
//   POST /verifactu                  takes an invoice's signed XML with its signature (firma) and checks both against the huella
//   POST /comprobar_nif              checks a tax number's control character (DNI, NIE, CIF)
//   POST /verificacion_presencial    checks the issuer's huella chain
//   GET  /xml/{tbai}.xml, /qr?id=    the signed XML (xmlUrl) and the QR link's page of an invoice
// A request that lacks a field the back end always sends is refused (ErrorCode/ErrorCodigo not 0, the reason in
// Error/ErrorDescripcion). Invoices are kept while it runs. Run: TicketBAI.exe 127.0.0.1:PORT
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Xml.Linq;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace TicketBAI
{
    public class Gateway : IDisposable
    {
        class Line { public string descripcion; public decimal cantidad, importe_total, tipo_iva, tipo_re; }
        class Iva { public decimal tipo_iva, @base, cuota_iva, tipo_re, cuota_re, total; }
        class Invoice
        {
            public string emisor, serie, destinatario, nombre, fecha, hora, anterior, huella, tbai, qr, estado = "Registrada";
            public int numero;
            public DateTime emitida;
            public List<Line> lines;
            public List<Iva> ivas;
            public decimal total;
        }

        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        readonly HttpListener listener = new HttpListener();
        readonly List<Invoice> invoices = new List<Invoice>();
        readonly string address;

        public Gateway(string address)
        {
            this.address = address;
            listener.Prefixes.Add($"http://{address}/");
            listener.Start();
            listener.BeginGetContext(Accept, null);
        }

        void Accept(IAsyncResult result)
        {
            try
            {
                var context = listener.EndGetContext(result);
                listener.BeginGetContext(Accept, null);
                Answer(context);
            }
            catch (Exception) when (!listener.IsListening) { }
        }

        void Answer(HttpListenerContext context)
        {
            var request = context.Request;
            string text, type = "application/json; charset=utf-8";
            lock (invoices)
            {
                if (request.HttpMethod == "GET")
                {
                    var inv = invoices.FirstOrDefault(i => request.Url.AbsolutePath == $"/xml/{i.tbai}.xml" || request.Url.AbsolutePath == "/qr" && request.QueryString["id"] == i.tbai);
                    if (inv == null) context.Response.StatusCode = 404;
                    type = request.Url.AbsolutePath == "/qr" ? "text/plain; charset=utf-8" : "application/xml; charset=utf-8";
                    text = inv == null ? "" : request.Url.AbsolutePath == "/qr"
                        ? $"TicketBAI {inv.tbai}\nNIF {inv.emisor}  {inv.serie}/{inv.numero}  {inv.fecha} {inv.hora}\nImporte {inv.total.ToString("0.00", Inv)}  {inv.estado}\n"
                        : Xml(inv).ToString();
                }
                else
                {
                    JObject reply;
                    try { reply = Handle(request.Url.AbsolutePath, JObject.Parse(new StreamReader(request.InputStream, Encoding.UTF8).ReadToEnd())); }
                    catch (JsonException e) { reply = Refusal(1, "JSON no válido: " + e.Message); }
                    text = reply.ToString(Formatting.None);
                }
            }
            var bytes = Encoding.UTF8.GetBytes(text);
            context.Response.ContentType = type;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }

        JObject Handle(string path, JObject req)
        {
            var emisor = (string)req.SelectToken("titular.nif");
            if (string.IsNullOrEmpty(emisor) || string.IsNullOrEmpty((string)req.SelectToken("titular.codigo")))
                return Refusal(1, "Falta el campo titular.nif o titular.codigo");
            switch (path)
            {
                case "/factura/alta":
                    return Alta(emisor, req);
                case "/factura/datos":
                case "/factura/anulacion":
                    if (req["factura"] == null && req["comprobar"] == null && req["comprobantes"] == null)
                        return Refusal(1, "Falta el campo factura");
                    var found = Find(emisor, req);
                    if (found == null) return Refusal(3, "La factura no existe");
                    if (path == "/factura/datos") return Reply(found);
                    if (found.estado == "Anulada") return Refusal(4, $"La factura {found.serie}/{found.numero} ya está anulada");
                    found.estado = "Anulada";
                    return Reply(found);
                case "/verifactu":
                    return Verifactu(emisor, req);
                case "/comprobar_nif":
                    var nif = (string)req.SelectToken("comprobar.nif");
                    if (string.IsNullOrEmpty(nif)) return Refusal(1, "Falta el campo comprobar.nif");
                    return NifValido(nif) ? Correcto($"NIF {nif} correcto") : Refusal(2, $"NIF {nif} no válido");
                case "/verificacion_presencial":
                    var mine = invoices.Where(i => i.emisor == emisor).ToList();
                    var roto = mine.Where((i, n) => i.anterior != (n == 0 ? "" : mine[n - 1].huella) || i.huella != Huella(i)).FirstOrDefault();
                    return roto == null ? Correcto($"{emisor}: {mine.Count} facturas, encadenamiento correcto") : Refusal(6, $"Encadenamiento roto en {roto.serie}/{roto.numero}");
            }
            return Refusal(1, "No existe " + path);
        }

        // NewTicketBAI sends factura, detalles (rate in percent, discount apart) and, for a full invoice, destinatario;
        // 导出TicketBAI sends CPE (2: full invoice) and comprobantes with Detalles (rate in percent in IVADetalles).
        JObject Alta(string emisor, JObject req)
        {
            var comprobante = req["comprobantes"]?.FirstOrDefault();
            var detalles = (req["detalles"] ?? comprobante?["Detalles"]) as JArray;
            if (detalles == null || detalles.Count == 0) return Refusal(1, "Falta el campo detalles");
            var destinatario = comprobante ?? req["destinatario"];
            var nif = (string)destinatario?["nif"];
            if (nif != null && !NifValido(nif)) return Refusal(2, $"NIF del destinatario {nif} no válido");
            bool conIva = comprobante != null || (int?)req.SelectToken("factura.detalles_con_iva") == 1;
            bool ticket = comprobante != null ? (int?)req["CPE"] != 2 : req.SelectToken("factura.FacturaTipo")?.ToString() is "1" or "Ticket";
            var lines = detalles.Select(d => new Line
            {
                descripcion = (string)d["descripcion"],
                cantidad = (decimal?)d["cantidad"] ?? 0,
                importe_total = Math.Round(((decimal?)d["importe_total"] ?? 0) * (100 - ((decimal?)d["descuento_porcentaje"] ?? 0)) / 100, 2),
                tipo_iva = Math.Round((decimal?)(d.SelectToken("IVADetalles[0].tipo") ?? d["tipo_iva"]) ?? 0, 2),
                tipo_re = Math.Round((decimal?)d.SelectToken("IVADetalles[0].cuota_recargo_equivalencia") ?? 0, 2)
            }).ToList();
            // Per rate: with VAT in the details the base is taken out of their sum, without it the quotas are added.
            var ivas = lines.GroupBy(l => new { l.tipo_iva, l.tipo_re }).Select(g =>
            {
                decimal sum = g.Sum(l => l.importe_total), b = conIva ? Math.Round(sum / (1 + (g.Key.tipo_iva + g.Key.tipo_re) / 100), 2) : sum;
                decimal re = Math.Round(b * g.Key.tipo_re / 100, 2), total = conIva ? sum : b + Math.Round(b * g.Key.tipo_iva / 100, 2) + re;
                return new Iva { tipo_iva = g.Key.tipo_iva, @base = b, cuota_iva = total - b - re, tipo_re = g.Key.tipo_re, cuota_re = re, total = total };
            }).OrderBy(v => v.tipo_iva).ToList();
            var now = DateTime.Now;
            var inv = new Invoice
            {
                emisor = emisor, serie = ticket ? "T" : "F", destinatario = nif, nombre = (string)destinatario?["nombre"],
                emitida = now.AddTicks(-(now.Ticks % TimeSpan.TicksPerSecond)), fecha = now.ToString("dd-MM-yyyy", Inv), hora = now.ToString("HH:mm:ss", Inv),
                lines = lines, ivas = ivas, total = ivas.Sum(v => v.total), anterior = invoices.LastOrDefault(i => i.emisor == emisor)?.huella ?? ""
            };
            inv.numero = invoices.Count(i => i.emisor == emisor && i.serie == inv.serie) + 1;
            inv.huella = Huella(inv);
            inv.tbai = Crc($"TBAI-{emisor}-{now.ToString("ddMMyy", Inv)}-{inv.huella.Substring(0, 13)}-");
            inv.qr = Crc($"http://{address}/qr?id={inv.tbai}&s={inv.serie}&nf={inv.numero}&i={inv.total.ToString("0.00", Inv)}&cr=");
            invoices.Add(inv);
            return Reply(inv);
        }

        Invoice Find(string emisor, JObject req)
        {
            var mine = invoices.Where(i => i.emisor == emisor);
            if (req["factura"] is JObject f)
                return mine.FirstOrDefault(i => i.serie == (string)f["serie"] && i.numero == (int?)f["numero"] && (f["fecha"] == null || i.fecha == (string)f["fecha"]));
            if (req["comprobar"] != null)
            {
                var id = (string)req["comprobar"];
                if (id.Length < 14 || !DateTime.TryParseExact(id.Substring(id.Length - 14), "yyyyMMddHHmmss", Inv, DateTimeStyles.None, out var from)) return null;
                var serie = id.Substring(0, id.Length - 14);
                return mine.FirstOrDefault(i => (serie == "" || i.serie == serie) && i.emitida >= from);
            }
            var c = req["comprobantes"].FirstOrDefault();
            var total = c?["Detalles"]?.Sum(d => Math.Round((decimal?)d["importe_total"] ?? 0, 2));
            return mine.LastOrDefault(i => i.estado != "Anulada" && i.serie == ((int?)req["CPE"] == 2 ? "F" : "T") && i.destinatario == (string)c?["nif"] && i.total == total);
        }

        JObject Verifactu(string emisor, JObject req)
        {
            var datos = (string)req.SelectToken("facturaEmitida.datosFacturaEmitida");
            var firma = (string)req.SelectToken("facturaEmitida.firma");
            if (string.IsNullOrEmpty((string)req.SelectToken("sistemaInformatico.nombre")) || string.IsNullOrEmpty(datos) || string.IsNullOrEmpty(firma))
                return Refusal(1, "Falta el campo sistemaInformatico.nombre, facturaEmitida.datosFacturaEmitida o facturaEmitida.firma");
            XElement xml;
            try { xml = XElement.Parse(Encoding.UTF8.GetString(Convert.FromBase64String(datos))); }
            catch (Exception e) when (e is FormatException || e is System.Xml.XmlException) { return Refusal(1, "datosFacturaEmitida no es un XML en base64: " + e.Message); }
            var inv = invoices.FirstOrDefault(i => i.emisor == emisor && i.emisor == (string)xml.Descendants("NIF").FirstOrDefault()
                && i.serie == (string)xml.Descendants("SerieFactura").FirstOrDefault() && i.numero.ToString(Inv) == (string)xml.Descendants("NumFactura").FirstOrDefault());
            if (inv == null) return Refusal(3, "La factura del XML no existe");
            if (firma != inv.huella || (string)xml.Descendants("SignatureValue").FirstOrDefault() != inv.huella)
                return Refusal(5, $"La firma no corresponde a la factura {inv.serie}/{inv.numero}");
            return Reply(inv);
        }

        JObject Reply(Invoice inv) => new JObject
        {
            ["ErrorCode"] = 0, ["ErrorCodigo"] = 0, ["serie"] = inv.serie, ["numero"] = inv.numero, ["tbai"] = inv.tbai, ["url"] = inv.qr,
            ["huella"] = inv.huella, ["xmlUrl"] = $"http://{address}/xml/{inv.tbai}.xml",
            ["factura"] = new JObject
            {
                ["serie"] = inv.serie, ["numero"] = inv.numero, ["fecha"] = inv.fecha, ["hora"] = inv.hora, ["tbai"] = inv.tbai, ["qr"] = inv.qr,
                ["importe_total"] = inv.total, ["estado"] = inv.estado
            },
            ["detalles"] = JArray.FromObject(inv.lines), ["ivas"] = JArray.FromObject(inv.ivas)
        };

        static JObject Correcto(string text) => new JObject { ["ErrorCode"] = 0, ["ErrorCodigo"] = 0, ["ErrorDescripcion"] = text };

        static JObject Refusal(int code, string text) => new JObject { ["ErrorCode"] = code, ["ErrorCodigo"] = code, ["Error"] = text, ["ErrorDescripcion"] = text };

        /// <summary>
        /// The huella here is an uppercase hex SHA-256 over these fields, and the previous
        /// invoice's full huella is chained in. A TicketBAI invoice is signed with an XAdES
        /// signature from the issuer's certificate, and its chaining element carries the first 100
        /// characters of the previous invoice's SignatureValue.
        /// </summary>
        static string Huella(Invoice i)
        {
            using (var sha = SHA256.Create())
                return string.Concat(sha.ComputeHash(Encoding.UTF8.GetBytes($"{i.anterior}|{i.emisor}|{i.serie}|{i.numero}|{i.fecha}|{i.hora}|{i.total.ToString("0.00", Inv)}")).Select(b => b.ToString("X2")));
        }

        /// <summary>The text followed by its CRC-8 (polynomial 0x07) in three digits.</summary>
        static string Crc(string text)
        {
            int crc = 0;
            foreach (var b in Encoding.UTF8.GetBytes(text))
            {
                crc ^= b;
                for (int k = 0; k < 8; k++) crc = ((crc & 0x80) != 0 ? crc << 1 ^ 0x07 : crc << 1) & 0xFF;
            }
            return text + crc.ToString("D3", Inv);
        }

        /// <summary>A Spanish tax number with a right control character: DNI (8 digits), NIE (X/Y/Z for 0/1/2) or CIF.</summary>
        static bool NifValido(string nif)
        {
            nif = nif.Trim().ToUpperInvariant();
            var dni = nif.Length == 9 && "XYZ".IndexOf(nif[0]) >= 0 ? "XYZ".IndexOf(nif[0]) + nif.Substring(1) : nif;
            if (Regex.IsMatch(dni, @"^\d{8}[A-Z]$")) return "TRWAGMYFPDXBNJZSQVHLCKE"[int.Parse(dni.Substring(0, 8), Inv) % 23] == dni[8];
            // Both forms of control character, digit or letter, are accepted for every
            // organisation letter. The CIF rules tie some first letters, such as A, B, E and H, to
            // a digit, and others, such as P, Q, S and W, to a letter.
            if (!Regex.IsMatch(nif, @"^[ABCDEFGHJNPQRSUVW]\d{7}[0-9A-J]$")) return false;
            int sum = 0;
            for (int k = 1; k <= 7; k++) sum += k % 2 == 0 ? nif[k] - '0' : (nif[k] - '0') * 2 / 10 + (nif[k] - '0') * 2 % 10;
            int control = (10 - sum % 10) % 10;
            return nif[8] == (char)('0' + control) || nif[8] == "JABCDEFGHI"[control];
        }

        static XElement Xml(Invoice i) => new XElement("TicketBai",
            new XElement("Sujetos", new XElement("Emisor", new XElement("NIF", i.emisor)),
                i.destinatario == null ? null : new XElement("Destinatarios", new XElement("IDDestinatario", new XElement("NIF", i.destinatario), new XElement("ApellidosNombreRazonSocial", i.nombre)))),
            new XElement("Factura",
                new XElement("CabeceraFactura", new XElement("SerieFactura", i.serie), new XElement("NumFactura", i.numero),
                    new XElement("FechaExpedicionFactura", i.fecha), new XElement("HoraExpedicionFactura", i.hora)),
                new XElement("DatosFactura",
                    new XElement("DetallesFactura", i.lines.Select(l => new XElement("IDDetalleFactura", new XElement("DescripcionDetalle", l.descripcion),
                        new XElement("Cantidad", l.cantidad), new XElement("ImporteTotal", l.importe_total), new XElement("TipoImpositivo", l.tipo_iva)))),
                    new XElement("ImporteTotalFactura", i.total)),
                new XElement("TipoDesglose", i.ivas.Select(v => new XElement("DetalleIVA", new XElement("BaseImponible", v.@base), new XElement("TipoImpositivo", v.tipo_iva),
                    new XElement("CuotaImpuesto", v.cuota_iva), new XElement("TipoRecargoEquivalencia", v.tipo_re), new XElement("CuotaRecargoEquivalencia", v.cuota_re))))),
            new XElement("HuellaTBAI", new XElement("EncadenamientoFacturaAnterior", new XElement("SignatureValueFirmaFacturaAnterior", i.anterior))),
            new XElement("Signature", new XElement("SignatureValue", i.huella)));

        public void Dispose() => listener.Close();
    }

    static class Program
    {
        static void Main(string[] args)
        {
            using (new Gateway(args[0]))
            {
                Console.WriteLine($"TicketBAI gateway stand-in on http://{args[0]}/");
                Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}
