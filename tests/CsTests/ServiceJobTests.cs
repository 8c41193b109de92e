using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading.Tasks;
using DORVOLIO.Models.Entity;
using DORVOLIO.Models.Restaurant;
using DORVOLIO.Restaurant;
using DORVOLIO.Services;
using Xunit;

namespace CsTests
{
    /// <summary>Jobs that reach a server: the TicketBAI gateway and the cloud print relay, played here by one local HTTP answer.</summary>
    public class ServiceJobTests : DbTest
    {
        static (string url, Task<(string path, string body)> request) Serve(string answer)
        {
            var port = new Random().Next(20000, 30000);
            var url = $"http://127.0.0.1:{port}/";
            var listener = new HttpListener();
            listener.Prefixes.Add(url);
            listener.Start();
            var request = Task.Run(() =>
            {
                var ctx = listener.GetContext();
                var body = new StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd();
                var bytes = Encoding.UTF8.GetBytes(answer);
                ctx.Response.ContentLength64 = bytes.Length;
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                ctx.Response.Close();
                listener.Stop();
                return (ctx.Request.Url.AbsolutePath, body);
            });
            return (url, request);
        }

        [Fact]
        public async Task A_kitchen_ticket_goes_to_the_preview_and_its_lines_are_then_printed()
        {
            S.AddCategories(new ResCategories { CategoryName = "Platos", PrintGroup = 1 });   // a product of no category is on no ticket
            var p = Product(1, "1", "Paella", 5m, 1);
            int id = S.NewOrUpdate(null, "5", "Mesa 5", null).OrderID;
            Line(id, p, 2, action: "Cook");
            string shown = null;
            var text = await S.PrintIt(EnumsRes.PrintType.预览小票ESC_POS格式, id, null, (t, _, _) => { shown = t; return true; }, null);
            Assert.Contains("1 x   2   Paella", shown);
            Assert.Contains("Cocina", text);
            for (int i = 0; i < 50 && S.GetTicketActions(id).Any(); i++) await Task.Delay(100);
            Assert.Empty(S.GetTicketActions(id));
        }

        [Fact]
        public async Task An_order_is_registered_as_a_TicketBAI_invoice()
        {
            S.AddCustomer(new ResCustomersLite { CustomerID = "5", CompanyName = "Mesa 5" });   // the invoice's CustomerName
            var p = Product(1, "1", "Paella", 5m);
            int id = S.NewOrUpdate(null, "5", "Mesa 5", null).OrderID;
            Line(id, p, 2);
            var (url, request) = Serve("{\"ErrorCode\":0,\"factura\":{\"serie\":\"A\",\"numero\":7,\"qr\":\"q\",\"tbai\":\"TB-1\",\"entorno\":\"Prueba\",\"fecha\":\"01-01-2026\"},"
                + "\"detalles\":[{\"cantidad\":2}],\"ivas\":[{\"tipo_iva\":10,\"base\":9.09,\"cuota_iva\":0.91,\"total\":10}]}");
            Rservice.appSetting.TicketBAI_API = url.TrimEnd('/');

            var res = await S.NewTicketBAI(id, "B12345678", 0.10f);

            Assert.Equal(0, res.ErrorCode);
            var sent = await request;
            Assert.Equal("/factura/alta", sent.path);
            Assert.Contains("\"tipo_iva\":10.0", sent.body);
            Assert.Contains("\"nif\":\"B12345678\"", sent.body);
            var stored = S.查询TicketBAI_不含退单(id);
            Assert.Equal("Prueba-A", stored.serie);
            Assert.Equal("TB-1", stored.ResponseTbai.factura.tbai);
            Assert.Equal("Prueba-A/7", S.GetTicket(id).EInvoiceNumber);
            Assert.Contains("10%", S.处理IvaDetalles(new() { "TB-1" }));
        }

        [Fact]
        public void With_a_cloud_relay_the_ticket_goes_there()
        {
            S.AddConfig(new configWeb { keyname = "ADA501AAAA", kevalue = "P1", Descr = "x" });
            S.loadCfg(true);
            var (url, request) = Serve("ok");
            Rservice.CloudPrint = new CloudPrintService(url);
            try
            {
                var res = Printer_ESC_POS.PrnTicket(S, null, "Mesa 5", "2 x Paella", null, null, "");
                Assert.Equal("Print sucess!", res[0]);
                var body = request.Result.body;
                Assert.StartsWith("‰prn‰P1‰\u001b@", body);
                Assert.Contains("2 x Paella", body);
                Assert.EndsWith("‰end", body);
            }
            finally
            {
                Rservice.CloudPrint = null;
            }
        }
    }
}
