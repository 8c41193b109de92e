/*
 * Runs the TicketBAI calls of both paths against the gateway listener. Each test builds a paid
 * order of 25.00 through Order, registers it, and checks the stored record, its QR link, the tax
 * split and the later lookup and cancellation calls. The gateway address and codes live in the
 * static Rservice.appSetting, so the constructor sets them and the teardown restores a default.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using DORVOLIO.Models.Configs;
using DORVOLIO.Models.Restaurant;
using DORVOLIO.Restaurant;
using Xunit;

namespace CsTests
{
    /// <summary>The TicketBAI jobs of both paths, against the gateway stand-in (stubs/TicketBAI) on 127.0.0.1:18941.</summary>
    public class TicketBAITests : DbTest, IDisposable
    {
        const string Nif = "B12345674";
        /// <summary>
        /// xUnit builds a new class instance for each test, so each test gets its own gateway
        /// listener, disposed in the teardown.
        /// </summary>
        readonly TicketBAI.Gateway gateway = new TicketBAI.Gateway("127.0.0.1:18941");

        public TicketBAITests()
        {
            Rservice.appSetting = new AppSetting { TicketBAI_API = "http://127.0.0.1:18941", TicketBAICode = "C1", EInvoiceCode = "12345678" };
        }

        void IDisposable.Dispose()
        {
            gateway.Dispose();
            Rservice.appSetting = new AppSetting();
            Dispose();
        }

        /// <summary>A paid order of desk 5 (customer "Casa Pepe"): 2 x Paella at 12.50.</summary>
        int Order(string taxNumber = null)
        {
            Startup.fsql.Insert(new ResCustomers { CustomerID = "5", CompanyName = "Casa Pepe", TaxNumber = taxNumber }).ExecuteAffrows();
            int id = S.NewOrUpdate(null, "5", "Mesa 5", null).OrderID;
            Line(id, Product(1, "1", "Paella", 12.5m), 2);
            // The order is marked 已结账 (the stored form of "Pagado") with a time one minute back,
            // so it counts as paid.
            Startup.fsql.Update<ResOrders>().Set(a => a.Status, "已结账").Set(a => a.RequiredDate, DateTime.Now.AddMinutes(-1)).Where(a => a.OrderID == id).ExecuteAffrows();
            return id;
        }

        [Fact]
        public async Task NewTicketBAI_registers_an_order_that_is_then_found_sent_signed_and_cancelled()
        {
            int id = Order();
            var res = await S.NewTicketBAI(id, Nif, 0.10f);

            Assert.Equal((0, "T", "1"), (res.ErrorCode, res.factura.serie, res.factura.numero));
            var stored = S.查询TicketBAI_不含退单(id);
            // The link is cut before "&cr=" so only its fixed part is compared: the UUID, series
            // T, number 1 and amount 25.00.
            Assert.Equal($"http://127.0.0.1:18941/qr?id={stored.UUID}&s=T&nf=1&i=25.00", stored.Url.Substring(0, stored.Url.IndexOf("&cr=")));
            // At 0.10 tax, 25.00 / 1.10 = 22.727, giving a base of 22.73 and a tax of 25.00 -
            // 22.73 = 2.27.
            Assert.Equal((22.73m, 2.27m), (stored.ResponseTbai.ivas.Single()._base, stored.ResponseTbai.ivas.Single().cuota_iva));
            Assert.Equal("T/1", S.GetTicket(id).EInvoiceNumber);
            Assert.Equal(stored.UUID, (await S.查询票据是否已存在(id, Nif)).tbai);

            // The signed XML the gateway gives (xmlUrl), kept where 生成TicketBAI reads it, goes with the invoice's huella as its signature.
            var xml = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TicketBAI", "Recieved", Path.GetFileName(stored.ResponseTbai.xmlUrl));
            Directory.CreateDirectory(Path.GetDirectoryName(xml));
            using (var client = new WebClient()) client.DownloadFile(stored.ResponseTbai.xmlUrl, xml);
            // Reads the signed XML from the folder filled above; without that file the send cannot
            // attach its signature.
            var sent = await S.生成TicketBAI(id, Nif);
            Assert.Equal((0, null, "1"), (sent.ErrorCodigo, sent.ErrorDescripcion, sent.factura?.numero));

            // Cancelling adds a "Retorno" record that holds series T and "Anulada", so it is the
            // last entry returned.
            Assert.Equal("Anulada", (await S.FacturaAnulacion(id, Nif)).factura.estado);
            Assert.Equal(("Retorno", "T", "Anulada"), S.查询TicketBAI(id).Select(e => (e.CustomerName, e.serie, e.Error)).Last());
        }

        [Fact]
        public async Task 处理电子发票_registers_a_paid_order_that_is_then_found_and_cancelled()
        {
            int id = Order();
            Assert.True(await S.处理电子发票(id));

            var stored = S.查询TicketBAI_不含退单(id);
            Assert.Equal(("T", "1", null), (stored.serie, stored.numero, stored.Error));
            Assert.StartsWith($"http://127.0.0.1:18941/qr?id={stored.ResponseTbai.tbai}&s=T&nf=1&i=25.00", stored.Url);
            // No rate is passed on this path; 25.00 / 1.21 = 20.66 and 25.00 - 20.66 = 4.34.
            Assert.Equal((20.66m, 4.34m), (stored.ResponseTbai.ivas.Single()._base, stored.ResponseTbai.ivas.Single().cuota_iva));
            Assert.Equal(stored.HuellaInode, S.GetTicket(id).EInvoiceUUID);
            // 处理电子发票 names the issuer "xxx"; the follow-ups name it the same way.
            Assert.Equal(stored.ResponseTbai.tbai, (await S.VerificarTicketBAIFactura(id, "xxx")).tbai);
            Assert.Equal(0, (await S.删除发票TicketBAI(id, "xxx")).ErrorCode);
            Assert.Equal(("Retorno", "T", "Anulada"), S.查询TicketBAI(id).Select(e => (e.CustomerName, e.serie, e.Error)).Last());
        }

        [Fact]
        public async Task A_refused_request_gives_the_gateways_error()
        {
            int id = Order("B12345678");

            var res = await S.导出TicketBAI(id, Nif);

            // The gateway refuses this customer's tax number with code 2, and its message is
            // stored as the record's Error while the ticket keeps no EInvoiceUUID.
            Assert.Equal((2, "NIF del destinatario B12345678 no válido"), (res.ErrorCode, res.ErrorDescripcion));
            Assert.Equal(res.ErrorDescripcion, S.查询TicketBAI_不含退单(id).Error);
            Assert.Null(S.GetTicket(id).EInvoiceUUID);
            // The is var pattern always matches; it only lets the tuple be built inline from the
            // awaited result.
            Assert.Equal((2, "NIF B12345678 no válido"), ((await S.验证客户TicketBAI(5, Nif)) is var v ? (v.ErrorCodigo, v.ErrorDescripcion) : default));
        }
    }
}
