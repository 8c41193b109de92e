using System;
using System.Collections.Generic;
using System.Data.Common;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using DORVOLIO.Models.Configs;
using DORVOLIO.Models.Entity;
using DORVOLIO.Models.Restaurant;
using DORVOLIO.Services;
using DORVOLIO.TicketBAI;
using Newtonsoft.Json;

namespace DORVOLIO.Restaurant
{
    // Members of Rservice that the other parts call.
    public partial class Rservice
    {
        // The key and IV of the protected values (PP2012, PP2011, PP2000) are not part of the
        // sources; they stay unset.
        private static readonly string Decrypt_Key = null;
        private static readonly string Decrypt_AES_IV = null;

        /// <summary>Settings of the e-invoice gateway, set by the host program.</summary>
        public static AppSetting appSetting { get; set; } = new AppSetting();
        /// <summary>Program-wide options, set by the host program.</summary>
        public static GlobalConfig global { get; set; } = new GlobalConfig();
        /// <summary>Folder of the signed XML files the gateway sent back.</summary>
        static readonly string XmlRecievedFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TicketBAI", "Recieved");
        /// <summary>Folder of the downloaded invoice QR images.</summary>
        static readonly string QRCodeFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TicketBAI", "QRCode");
        /// <summary>Folder the database backups are written to.</summary>
        static readonly string BackupFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Backup");

        private readonly RestService _restService = new RestService();

        /// <summary>JSON sent to the gateway: empty fields are left out.</summary>
        private static readonly JsonSerializerSettings setting = new JsonSerializerSettings { NullValueHandling = NullValueHandling.Ignore };
        /// <summary>The same JSON, indented, for the console.</summary>
        private static readonly JsonSerializerSettings setting2 = new JsonSerializerSettings { NullValueHandling = NullValueHandling.Ignore, Formatting = Formatting.Indented };

        /// <summary>This program, as the e-invoice gateway is told.</summary>
        private static SistemaInformatico SIDark => new SistemaInformatico
        {
            nombre = typeof(Rservice).Assembly.GetName().Name,
            version = typeof(Rservice).Assembly.GetName().Version.ToString()
        };

        /// <summary>Runs a statement and gives the first cell of its result as text, or null.</summary>
        public string SQL_quiry1(string sql)
        {
            var value = Startup.fsql.Ado.ExecuteScalar(sql);
            return value == null || value is DBNull ? null : value.ToString();
        }

        /// <summary>Adds a whole-number setting (KeyType 1) to configWeb.</summary>
        public long AddInt(string keyname, int value, string descr)
        {
            return AddConfig(new configWeb { keyname = keyname, kevalue = value.ToString(), Descr = descr, KeyType = 1 });
        }

        public long AddInt(EnumsRes.ConfigKey key, int value, string descr)
        {
            return AddInt(key.ToString(), value, descr ?? key.ToString());
        }

        /// <summary>
        /// Report over the archived orders: with IsReportHistoryByDay the month of OrderDate1,
        /// otherwise its year (today's when unset).
        /// </summary>
        public List<ResReport> LoadReportHistory(out List<string> ListEInvoiceUUID, ReportOptions _reportOptions = null)
        {
            _reportOptions = _reportOptions ?? Startup.Options;
            var day = _reportOptions.OrderDate1 ?? DateTime.Now.Date;
            var byMonth = _reportOptions.IsReportHistoryByDay;
            var rows = Startup.fsql.Select<Orders_hitory>()
                .WhereIf(byMonth, a => a.OrderDate.Value.Month == day.Month && a.OrderDate.Value.Year == day.Year)
                .WhereIf(!byMonth, a => a.OrderDate.Value.Year == day.Year)
                .WhereIf(_reportOptions.IsOrderListOnlyApp, a => a.CustomerID.Length > 3)
                .OrderBy(a => a.FacturaID)
                .ToList();
            var items = rows.Select(a => new ResReport
            {
                CustomerID = a.CustomerID,
                OrderID = a.OrderID,
                InvoiceLabel = a.InvoiceLabel,
                FacturaID = a.FacturaID,
                OrderDate = a.OrderDate,
                RequiredDate = a.RequiredDate ?? a.OrderDate ?? DateTime.MinValue,
                Status = "已结账",
                Cash = a.Cash ?? 0,
                VISA = a.VISA ?? 0,
                PayOthers = a.PayOthers ?? 0,
                Vouchers = a.Vouchers ?? 0,
                SubTotal = a.SubTotal ?? 0,
                HisTotal = a.SubTotal ?? 0,
                EInvoiceUUID = a.EInvoiceUUID,
                EInvoiceNote = a.EInvoiceNote,
                EInvoiceNumber = a.EInvoiceNumber,
                txtInvoice = a.txtInvoice
            }).ToList();
            items.ForEach(a => GetFacturaInfo(a));
            ListEInvoiceUUID = items.Where(a => !string.IsNullOrEmpty(a.EInvoiceUUID) && a.EInvoiceUUID != "0").Select(a => a.EInvoiceUUID).ToList();
            return items;
        }

        /// <summary>After a ticket of this type is printed, its lines are no longer pending.</summary>
        private void 打印后取消对应标记(int orderID, EnumsRes.PrintType prntype)
        {
            ResetPrintAction(orderID, prntype);
        }

        private string 票脚(PrintOptions options)
        {
            return 票脚(options, "");
        }

        private string GetXmlRecievedPath(string fileName)
        {
            return Path.Combine(XmlRecievedFolder, fileName);
        }

        /// <summary>Submits the signed XML of an invoice.</summary>
        public async Task<string> VeriactuFactura(string data)
        {
            return await _restService.fetch(urlTicketBAI + "/verifactu", data, "POST", "application/json", "access-token", "", "Bearer", "", true, true);
        }

        public Task<string> SaveFacturaSimplificada(string data) => FacturaAlta(data);

        public Task<string> AnularFactura(string data) => FacturaAnulacion(data);

        public Task<string> ExistFactura(string data) => VerificarFactura(data);

        /// <summary>
        /// Backs the database of Startup.connstr up into BackupFolder. A failed backup is reported
        /// on the console and does not fail the caller.
        /// </summary>
        public async Task 备份数据库()
        {
            try
            {
                var csb = new DbConnectionStringBuilder { ConnectionString = Startup.connstr };
                var db = csb.TryGetValue("Initial Catalog", out var name) ? name.ToString() : "res_data";
                Directory.CreateDirectory(BackupFolder);
                var file = Path.Combine(BackupFolder, $"{db}_{DateTime.Now:yyyyMMddHHmmss}.bak");
                await Task.Run(() => Startup.fsql.Ado.ExecuteNonQuery($"BACKUP DATABASE [{db}] TO DISK = @file", new { file }));
            }
            catch (Exception ex)
            {
                Console.WriteLine("备份数据库: " + ex.Message);
            }
        }

        /// <summary>
        /// An order as the e-invoice export reads it, with its customer and lines; null when the
        /// order does not exist.
        /// </summary>
        public Task<OrderHeader> GetHeaderByID(int OrderID) => Task.Run(() =>
        {
            var order = Startup.fsql.Select<ResOrders>().Where(a => a.OrderID == OrderID).Include(a => a.Customers).ToOne();
            if (order == null) return null;
            var lines = Startup.fsql.Select<ResOrderDetails>().Where(a => a.OrderID == OrderID).ToList();
            return new OrderHeader
            {
                OrderID = order.OrderID,
                PayType = string.IsNullOrEmpty(order.PaymentType) || order.PaymentType == "cash" ? 4 : 0,
                IsSent = !string.IsNullOrEmpty(order.EInvoiceUUID) && order.EInvoiceUUID != "0",
                State = order.Status == "服务中" ? 1 : 2,
                TaxStatus = order.TaxInclude ? 1 : 2,
                TaxNumber = order.Customers?.TaxNumber,
                CompanyName = order.Customers?.CompanyName,
                Address = order.Customers?.Address,
                CreationTime = order.RequiredDate ?? order.OrderDate ?? DateTime.Now,
                UUID = order.EInvoiceUUID,
                SerieNumero = order.EInvoiceNumber,
                OrderTableDetail = lines.Select(d => new OrderHeaderDetail
                {
                    ItemName = d.ProductName,
                    Price = (100 - (decimal)(d.Discount ?? 0)) / 100 * d.UnitPrice * (d.Quantity ?? 0),
                    Quantity = d.Quantity ?? 0,
                    Tax = d.Tax
                }).ToList()
            };
        });

        /// <summary>Writes the e-invoice code and number of the header back to its order.</summary>
        public async Task HeadModifyAsync(OrderHeader head)
        {
            await Startup.fsql.Update<ResOrders>()
                .Set(a => a.EInvoiceUUID, head.UUID)
                .Set(a => a.EInvoiceNumber, head.SerieNumero)
                .Where(a => a.OrderID == head.OrderID)
                .ExecuteAffrowsAsync();
        }

        /// <summary>Stores the gateway's answer to an invoice of the order.</summary>
        public Task SaveEInvoice(OrderHeader head, FacturasRespone res) => Task.Run(() =>
            Startup.fsql.Insert<E_Invoice>().AppendData(new E_Invoice
            {
                OrderID = head.OrderID,
                CustomerName = string.IsNullOrWhiteSpace(head.CompanyName) ? "Cliente" : head.CompanyName,
                IsTicket = string.IsNullOrWhiteSpace(head.TaxNumber),
                serie = res.serie ?? res.factura?.serie,
                numero = res.numero ?? res.factura?.numero,
                UUID = res.huella,
                HuellaInode = res.huella,
                Url = res.url,
                Error = res.ErrorCode == 0 ? res.Error : res.ErrorDescripcion ?? res.Error,
                ResponseTbai = res
            }).ExecuteAffrows());

        /// <summary>Stores the gateway's answer to a cancellation, as a "Retorno" row.</summary>
        public Task SaveEInvoice(OrderHeader head, FormatoRetornoRespone res) => Task.Run(() =>
            Startup.fsql.Insert<E_Invoice>().AppendData(new E_Invoice
            {
                OrderID = head.OrderID,
                CustomerName = "Retorno",
                serie = res.factura?.serie ?? "",
                numero = res.factura?.numero ?? "",
                Error = res.factura?.estado
            }).ExecuteAffrows());

        /// <summary>Downloads an image (the invoice QR), keeps it in QRCodeFolder and returns it as base64.</summary>
        public string DownloadSave(string url, string name)
        {
            byte[] data;
            using (var client = new WebClient())
                data = client.DownloadData(url);
            foreach (var c in Path.GetInvalidFileNameChars()) name = name.Replace(c, '_');
            Directory.CreateDirectory(QRCodeFolder);
            File.WriteAllBytes(Path.Combine(QRCodeFolder, name + ".jpg"), data);
            return Convert.ToBase64String(data);
        }

        /// <summary>A VAT rate in percent as the gateway takes it, rid of float noise (21.000002 → 21).</summary>
        private static decimal atomTax(float percent)
        {
            return Math.Round((decimal)percent, 2);
        }
    }
}
