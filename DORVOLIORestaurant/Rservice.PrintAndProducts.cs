/*
 * Builds and prints the daily sales report and order tickets, assigns invoice or delivery-note
 * numbers to orders, and provides product queries and edits through the shared FreeSql instance.
 * PrintIt is the entry point: it checks the order, loads settings, then dispatches by print type,
 * and for the daily report goes to PrintDayReport. PrintDayReport gets its rows and totals from
 * LoadReport, chooses the printer and line width via 选择打印机, lays out fixed-width text columns, and
 * either hands the text to the preview callback or sends it to the ESC/POS printer. PrintAuto
 * assigns numbers by writing to the Orders table directly.
 */
using DORVOLIO.Models.Dto;
using DORVOLIO.Models.Restaurant;
using FreeSql;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using DORVOLIO.Models;
using System.Linq.Expressions;
using System.Data.SqlClient;
using Newtonsoft.Json.Linq;
using System.Net.Http;
using Newtonsoft.Json;
using DORVOLIO.Services;
using System.Collections.Concurrent;
using System.Windows;
using static DORVOLIO.Restaurant.EnumsRes;
using System.Configuration.Provider;
using System.Runtime.ConstrainedExecution;
using System.Net.Http.Headers;
using System.Data;
using ESC_POS_USB_NET.Printer;

using DBRes = DORVOLIO.Restaurant.Startup;
using DORVOLIO.TicketBAI;
using System.Drawing.Imaging;
using Microsoft.Extensions.Configuration;
using System.Threading.Tasks;
using System;
#pragma warning disable CS1587 // XML comment is not placed on a valid language element
/// <summary>
/// 
///  !   禁止使用单下引号、非ASCII字符
///  !   禁止用退格键、Tab键做缩进
///  !   禁止使用省略注释
///  !   提交前必须备份代码
/// 
/// </summary>
#pragma warning restore CS1587 // XML comment is not placed on a valid language element
#pragma warning disable CA1416
namespace DORVOLIO.Restaurant
{
    public partial class Rservice
    {
        /// <summary>
        /// 打印-- 按天
        /// </summary>
        /// <param name="somethins">打印的设置</param>
        /// <param name="orderDate1">按天报表时的日期</param>
        public string PrintDayReport(PrintType prntype, PrintOptions somethins, DateTime orderDate1, Func<string, string, string, bool> 打印预览)
        {
            // Only orders with the closed status are reported. The history and monthly switches
            // are copied from global settings, so LoadReport picks the day or history query from
            // them.
            var 查询条件 = new ReportOptions
            {
                Status = "已结账",
                OrderDate1 = orderDate1,
                OrderDate2 = "",
                IsOrderListOnlyApp = G.isOrderListOnlyApp,
                IsReportMounth = G.isReportMounth,
                IsReportHistory = G.isReportHistory,
                IsReportHistoryByDay = G.isReportHistoryByDay,
            };

            // LoadReport always builds ResReportTotal as a one-element list, so the First() calls
            // on it below always find a row.
            var ResReportFullX = LoadReport(查询条件);

            string str打印成功标志;
            #region 打印小票

            string Printer = G.CFG_Printer;
            #region 选择 打印机 打印格式
            var PrinterLineWords = 48;
            string prnTitle = "";
            // Sets Printer, the title and PrinterLineWords together. 48 is only the width used
            // when the printer name carries none and the half-width setting does not apply.
            选择打印机(prntype, false, ref prnTitle, ref Printer, ref PrinterLineWords);
            #endregion

            var sign = "=";
            {
                // Makes a full-width rule of '=' characters followed by a newline. For example, a
                // width of 48 gives 48 '=' characters.
                sign = sign.PadRight(PrinterLineWords, '=') + Environment.NewLine;
            };
            var sign2 = "-";
            {
                sign2 = sign2.PadRight(PrinterLineWords, '-') + Environment.NewLine;
            };

            string prn_Txt = "", prn_Head = "", Combo, Head2 = "", Head3 = "", Head4;


            // Fills prn_Txt and prn_Head with the ticket heading. Head2 and Head3 are passed by
            // value, so the calls below set them again.
            小票抬头(somethins, ref prn_Txt, ref prn_Head, Head2, Head3);


            #region  日期 数据  

            var OrderDateStr = DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss");
            // prn_Head is padded to the full line width and followed by a blank line, so the date
            // line starts on its own line.
            prn_Head = prn_Head.PadRight(PrinterLineWords, ' ') + Environment.NewLine + Environment.NewLine;

            Head4 = "Fecha: " + OrderDateStr;
            Head4 = Head4.PadRight(PrinterLineWords, ' ') + Environment.NewLine;

            // A custom heading in the options replaces Head3. Otherwise the value it already holds
            // is padded to full width.
            if (somethins.Head != null)
            {
                Head3 = somethins.Head;
            }
            Head3 = Head3.PadRight(PrinterLineWords, ' ') + Environment.NewLine; ;
            #endregion

            var Head_ = sign + prn_Head + Head4 + Head3;
            #region 可选的抬头

            if (!string.IsNullOrWhiteSpace(somethins.InvoiceInfo))
            {
                // The optional invoice block is framed by two '-' rules and followed by a blank
                // line.
                Head_ += sign2 + somethins.InvoiceInfo + sign2 + Environment.NewLine;
                ;
            }
            #endregion

            var Combo1 = "";

            char fill = ' ';
            const int w_SubTotal = 10;
            // The invoice column takes whatever the date (23) and subtotal (10) columns leave, so
            // 48 characters per line gives 15 and 32 gives 0. Anything under 33 leaves this column
            // at zero width.
            int w_Type = Math.Max(0, PrinterLineWords - 23 - w_SubTotal);

            // The date column is a fixed 23 characters, matching the 23 subtracted when w_Type is
            // worked out.
            Combo1 += "Fecha ".PadRight(23, fill);
            Combo1 += "Factura ".PadRight(w_Type, fill);
            Combo1 += "Subtotal".PadLeft(w_SubTotal, fill);
            Combo1 += Environment.NewLine;
            Combo1 += sign2;
            foreach (var item in ResReportFullX.ResReport)
            {
                Combo1 += item.OrderDateStrES.PadRight(23, fill);


                // The electronic invoice number is used when it is not blank. Otherwise the
                // FacturaID is used, or an empty string when FacturaID is null.
                string No = !string.IsNullOrWhiteSpace(item.EInvoiceNumber) ? item.EInvoiceNumber : item.FacturaID?.ToString() ?? "";

                // Width is measured in bytes of the default encoding, so characters that take more
                // than one byte count more than once.
                var byte_count = Encoding.Default.GetByteCount(No);
                if (byte_count > w_Type)
                {
                    // Cuts the number to w_Type characters decoded from its bytes, and turns any
                    // '?' from partial decoding into a space.
                    No = new string(Encoding.Default.GetChars(Encoding.Default.GetBytes(No), 0, w_Type)).Replace("?", " ");
                }
                else
                {
                    var blanks = " ";
                    try
                    {
                        // blanks starts as one space and PadRight only lengthens it. For example,
                        // w_Type 15 and "123" (3 bytes) give 12 spaces, making the column 15 wide.
                        // A number of exactly w_Type bytes still gets the single starting space.
                        blanks = blanks.PadRight(w_Type - byte_count, fill);
                    }
                    catch
                    {
                        try
                        {
                            blanks = blanks.PadRight(w_Type - byte_count, fill);
                        }
                        catch
                        {
                        }
                    }
                    No += blanks;
                }
                Combo1 += No;
                // The subtotal is right-aligned in the last 10 characters with two decimals.
                Combo1 += item.SubTotal.ToString("N2").PadLeft(w_SubTotal, fill);
                Combo1 += Environment.NewLine;
            }

            Combo1 += sign2;

            Head2 = 票脚(somethins);
            Combo = "";
            // When this setting is on, the cash, card, other and voucher totals from the single
            // total row are printed above the tax lines.
            if (GetConfigBool(ConfigKey.仅小票打印机打印XXXXXXX))
            {
                Combo += "Cash       " + 格式化金额(ResReportFullX.ResReportTotal.First().Cash) + Environment.NewLine;
                Combo += "VISA       " + 格式化金额(ResReportFullX.ResReportTotal.First().VISA) + Environment.NewLine;
                Combo += "Otros      " + 格式化金额(ResReportFullX.ResReportTotal.First().PayOthers) + Environment.NewLine;
                Combo += "Tic. Res.  " + 格式化金额(ResReportFullX.ResReportTotal.First().Vouchers) + Environment.NewLine;
            }

            // Tax and base are taken as 10/110 and 100/110 of the subtotal. For example, a
            // subtotal of 110.00 gives 10.00 tax and 100.00 base.
            Combo += $"Iva({GetConfigInt(ConfigKey.全局_服务税百分比10)}%)   " + 格式化金额(ResReportFullX.ResReportTotal.First().SubTotal * 10 / 110) + Environment.NewLine;
            Combo += $"Base      " + 格式化金额(ResReportFullX.ResReportTotal.First().SubTotal * 100 / 110) + Environment.NewLine;
            Combo += $"TOTAL     " + 格式化金额(ResReportFullX.ResReportTotal.First().SubTotal) + Environment.NewLine;

            string Txt打印_ = prn_Txt + Head_ + Combo1 + Combo + Environment.NewLine + Head2;



            // The callback gets the full text. When it returns true, nothing is sent to the
            // printer. In both cases the text is returned to the caller.
            if (打印预览(Txt打印_, null, null))
            {
                //点的是取消打印
                str打印成功标志 = Txt打印_;
            }
            else
            {
                // The parts go to the printer one by one, not as the joined text, so the printer
                // code can treat each part on its own.
                Printer_ESC_POS.PrnTicket(this, prn_Txt, Head_, Combo1, Combo, Head2, Printer);
                str打印成功标志 = Txt打印_;
            }
            #endregion
            return str打印成功标志;
        }

        private void 选择打印机(PrintType prntype, bool 专用发票打印机, ref string PrintTypeStr, ref string Printer, ref int PrinterLineWords)
        {
            // Chooses the printer by print type first. The dedicated invoice printer below
            // overrides it when requested.
            Printer = ConventPrinterName(prntype);
            try
            {
                // If the print type has no usable description, the title falls back to the
                // description of the ESC/POS bill type.
                PrintTypeStr = prntype.DescriptionAttr();
            }
            catch
            {
                PrintTypeStr = PrintType.打印账单211ESC_POS文本生成.DescriptionAttr();
            }
            if (专用发票打印机)
            {
                Printer = G.CFG_PrinterInvoice;
                PrintTypeStr = PrintType.专用电子发票打印.DescriptionAttr();
            }

            //自动选择打印机
            PrinterLineWords = 打印机每行字数(Printer, PrinterLineWords, prntype);
        }

        private string ConventPrinterName(PrintType prntype)
        {
            // The first two kitchen types share one printer, the third uses the second kitchen
            // printer, and bar uses the bar printer. Any other type uses the main printer.
            return prntype switch
            {
                PrintType.厨房 => G.CFG_PrinterCook,
                PrintType.厨房II => G.CFG_PrinterCook,
                PrintType.厨房III => G.CFG_PrinterCookII,
                PrintType.吧台 => G.CFG_PrinterBar,
                _ => G.CFG_Printer,
            };
        }

        private int 打印机每行字数(string Printer, int PrinterLineWords, PrintType prntype)
        {
            // A name such as "POS:32" sets the width from its second part, and "POS:X:42" sets it
            // from its third part. A leading colon at position 0 is not treated as a separator. A
            // part that is not a number makes Convert.ToInt32 throw to the caller.
            if (Printer.IndexOf(":") > 0)
            {
                var prns = Printer.Split(':');
                PrinterLineWords = Convert.ToInt32(prns.Length >= 3 && prns[2] != null ? prns[2] : prns.Length >= 2 && prns[1] != null ? prns[1] : (object)PrinterLineWords);
            }
            else
            {
                // Without a width in the name, the half-width setting halves the width for the
                // second and third kitchen types and for bar. For example, 48 becomes 24.
                if (GetConfigBool(ConfigKey.小票打印机30Cpl打印工作单15))
                {
                    bool is15line = prntype == PrintType.厨房II || prntype == PrintType.厨房III || prntype == PrintType.吧台;
                    if (is15line)
                    {
                        PrinterLineWords /= 2;
                    }
                }
            }
            return PrinterLineWords;
        }

        public string 格式化金额(decimal value)
        {
            // Two decimals, right-aligned in 9 characters. Longer values are not cut.
            return value.ToString("N2").PadLeft(9, ' ');
        }


        /// <summary>
        /// Gives an order an invoice number (FacturaID) or a delivery-note number (AlbaranID). It
        /// returns true only when it writes a FacturaID. It returns false when a number already
        /// exists, when an AlbaranID is assigned, or when any exception occurs.
        /// </summary>
        public bool PrintAuto(int OrderID, bool visa = false, bool prntxtInvoice = false, int miniFace = 100)
        {
            string str文本小票IICol = null;
            try
            {
                // The default miniFace of 100 forces the card path, so an order without a
                // FacturaID always gets one.
                if (miniFace == 100)
                    visa = true;
                int? fid = null;
                bool 使用三联小票 = false;


                if (GetConfigBool(ConfigKey.启用发票专用打印机))
                {
                    if (prntxtInvoice)
                    {
                        使用三联小票 = true;
                        //读取是否有发票号码
                        fid = DBRes.fsql.Select<ResOrders>().Where(a => a.OrderID == OrderID && a.FacturaID > 0 && a.InvoiceLabel.Length > 0).First(a => a.FacturaID);
                        str文本小票IICol = SQL_quiry1("SELECT kevalue FROM configWeb where keyname = 'InvoiceIILabel'");
                        // Single quotes are doubled so the label can sit inside a SQL string
                        // literal. The fragment is added to the SET list of the updates below.
                        str文本小票IICol = 使用三联小票 ? $",InvoiceLabel='{str文本小票IICol?.Replace("'", "''")}'" : "";
                    }
                }
                else
                {
                    fid = DBRes.fsql.Select<ResOrders>().Where(a => a.OrderID == OrderID && a.FacturaID > 0).First(a => a.FacturaID);
                }

                if (visa && fid == null)
                {
                    // The next number is computed inside the UPDATE as max plus one, starting at 1
                    // on an empty table. In three-part mode only labelled orders count, so those
                    // orders have a numbering of their own.
                    var 门票流水s = "SELECT case when max(FacturaID) is null then 0 else max(FacturaID) end +1 FROM Orders";
                    if (使用三联小票)
                        门票流水s = "SELECT case when max(FacturaID) is null then 0 else max(FacturaID) end +1 FROM Orders where DATALENGTH(InvoiceLabel)>0";

                    SQL_quiry1($"Update Orders set FacturaID=({门票流水s}) {str文本小票IICol} where OrderID={OrderID}");
                    return true;
                }
                if (visa && fid == null)
                {
                    return false;
                }
                int? newAlbaranID = 0;
                int? AlbaranID = DBRes.fsql.Select<ResOrders>().Where(a => a.OrderID == OrderID && a.AlbaranID > 0).First(a => a.AlbaranID);
                if (AlbaranID == null && fid == null)
                {
                    // Today is matched on the yyyy-mm-dd text of RequiredDate, and only orders
                    // that are closing or closed count.
                    var todaySales = Convert.ToDecimal(SQL_quiry1($"SELECT   case when sum( SubTotal)is null then 0 else sum( SubTotal) end FROM Orders where ([Status]='结账中' or [Status]='已结账') and CONVERT(varchar(100), RequiredDate, 23) =CONVERT(varchar(100), GETDATE (), 23)"));
                    var invoicedSales = Convert.ToDecimal(SQL_quiry1($"SELECT  case when sum( SubTotal)is null then 0 else sum( SubTotal) end   FROM Orders where ([Status]='结账中' or [Status]='已结账') and FacturaID<>0 and CONVERT(varchar(100), RequiredDate, 23) =CONVERT(varchar(100), GETDATE (), 23)"));
                    // invoicedPercent is the percentage of today's closed or closing sales that already has an
                    // invoice number. For example, 300 out of 1000 gives 30. With no sales today
                    // the division throws, and the outer catch returns false.
                    var invoicedPercent = invoicedSales / todaySales * 100;
                    // An order gets an invoice while today's invoiced share is below miniFace. For
                    // example, with miniFace 30, a share of 25 gives an invoice and 40 gives a
                    // delivery note.
                    if (invoicedPercent < miniFace)
                    {
                        int newFID = DBRes.fsql.Select<ResOrders>().Max(a => a.FacturaID ?? 0) + 1;
                        if (使用三联小票)
                        {
                            newFID = DBRes.fsql.Select<ResOrders>().Max(a => a.FacturaID ?? 0) + 1;
                        }
                        else
                        {
                            newAlbaranID = DBRes.fsql.Select<ResOrders>().Max(a => a.AlbaranID ?? 0) + 1;
                        }
                        DBRes.fsql.Update<ResOrders>().Set(a => a.FacturaID == newFID).Where(a => a.OrderID == OrderID).ExecuteAffrows();
                        // The raw update writes the same number again and also sets the three-part
                        // label fragment, if there is one.
                        SQL_quiry1($"Update Orders set FacturaID=({newFID}) {str文本小票IICol} where OrderID={OrderID}");
                        return true;
                    }
                    else
                    {
                        newAlbaranID = DBRes.fsql.Select<ResOrders>().Max(a => a.AlbaranID ?? 0) + 1;
                        SQL_quiry1($"Update Orders set AlbaranID=({newAlbaranID}) where OrderID={OrderID}");
                    }
                }
            }
            catch { }

            return false;
        }
        public async Task<string> PrintIt(
            PrintType prntype,
            int? orderID,
            string invoiceInfo,
            Func<string, string, string, bool> 打印预览,
            Action<int> onRefresh,
            bool forceEInvoice = false,
            int miniFace = 100,
            bool prnTicketFootNvLogo = false,
            DateTime? orderDate1 = null

        )
        {
            // Only the daily report may run without an order id.
            if (prntype != PrintType.打印当日报表 && orderID == null)
                return "数据不合法";
            string ticket_txt = "";
            var options = new PrintOptions
            {
                OrderID = orderID ?? 0,
                ShipType = "",
                PaymentType = "",
                Remark = "",
                InvoiceInfo = invoiceInfo,
                MiniFace = miniFace,
                PrnTicketFootNvLogo = prnTicketFootNvLogo
            };

            // Outside history mode, a missing order returns null. An exception during that check
            // is ignored and printing goes on.
            if (!G.isReportHistory && orderID != null)
            {
                try
                {
                    if (DBRes.fsql.Select<ResOrders>().Where(a => a.OrderID == options.OrderID).Count() == 0)
                    {
                        return null;
                    }
                }
                catch { }

                //判断是否有备注 然后反写
                try
                {
                    // Reads the order's remark into the options, with an empty string when it is
                    // null, so the ticket can show it.
                    options.Remark = DBRes.fsql.Select<ResOrders>().Where(a => a.OrderID == options.OrderID).First(a => a.Remark ?? "");
                }
                catch { }
            }

            // Settings are reloaded before every print so that printer names and switches are
            // current.
            loadCfg(false);
            switch (prntype)
            {
                case PrintType.打印账单211ESC_POS文本生成:
                    ticket_txt = await Printone(options.OrderID, prntype, options, forceEInvoice, 打印预览);
                    break;
                case PrintType.预览小票ESC_POS格式:
                    ticket_txt = await PrintAuto(options.OrderID, ticket_txt, options, 打印预览, onRefresh);
                    break;
                case PrintType.打印当日报表:
                    // Without a given date, the report covers today from midnight.
                    ticket_txt = PrintDayReport(prntype, options, orderDate1 ?? DateTime.Now.Date, 打印预览);
                    break;
                case PrintType.打印电子发票:
                    if (G.isReportHistory) { ticket_txt = PrintoneHistory(options.OrderID, prntype, options, forceEInvoice, 打印预览); }
                    else
                    {
                        ticket_txt = await Printone(options.OrderID, prntype, options, forceEInvoice, 打印预览);
                    }
                    break;
                default:
                    ticket_txt = await PrintAuto(options.OrderID, ticket_txt, options, 打印预览, onRefresh);
                    break;
            }
            return ticket_txt;
        }
        #region 产品管理
        /// <summary>
        /// Computed on every read as the largest ProductID plus one, so two reads before an insert
        /// give the same code.
        /// </summary>
        public long NextProductCode => DBRes.fsql.Select<ResProducts>().Max(a => a.ProductID) + 1;
        /// <summary>
        /// 根据父级 获取记录数
        /// </summary>
        /// <param name="parent"></param>
        /// <returns></returns>
        public long GetProductsCount(string parent = null)
        {
            // A null parent counts all products.
            return DBRes.fsql.Select<ResProducts>().WhereIf(parent != null, a => a.Parent == parent).Count();
        }
        public List<ResProducts> GetProductsSql(string sql)
        {
            return DBRes.fsql.Select<ResProducts>().WithSql(sql).ToList();
        }

        public List<ResProducts> GetProducts(bool enablePhoto, int? EditCategoryID, string search, bool searchWithPrix)
        {
            var select = DBRes.fsql
                .Select<ResProducts>();

            // A category id of -1 or null means all categories. searchWithPrix switches the search
            // on code and both names from contains to starts-with.
            var rest = select.Include(a => a.resCategories)
                .WhereIf(EditCategoryID != -1 && EditCategoryID != null, a => a.CategoryID == EditCategoryID)
                .WhereIf(!string.IsNullOrWhiteSpace(search) && !searchWithPrix, a => (a.UserCode.Contains(search) || a.ProductName.Contains(search) || a.ProductName2.Contains(search)))
                 .WhereIf(!string.IsNullOrWhiteSpace(search) && searchWithPrix, a => (a.UserCode.StartsWith(search) || a.ProductName.StartsWith(search) || a.ProductName2.StartsWith(search)))
                .OrderBy(a => a.resCategories.PrintGroup)
                .OrderBy(a => a.resCategories.CategoryID)
                .OrderBy(a => a.UserCode.Length)
                .OrderBy(a => a.UserCode)
                ;


            var rest2 = rest.ToList();
            if (!enablePhoto)
                // 无论如何不返回图片
                rest2.ForEach(a => a.Picture = "");
            return rest2;
        }
        public long ProductCount()
        {
            return DBRes.fsql.Select<ResProducts>().Count();
        }
        public long DeleteProduct(int ProductID)
        {
            return DBRes.fsql.Delete<ResProducts>().Where(a => a.ProductID == ProductID).ExecuteAffrows();
        }
        public long AddProduct(ResProducts item)
        {
            return DBRes.fsql.Insert(item).ExecuteAffrows();
        }
        public long EditProduct(ResProducts item)
        {
            // SetSource updates the row that matches the item's primary key. The return value is
            // the number of affected rows, so 0 means no match.
            return DBRes.fsql.Update<ResProducts>().SetSource(item).ExecuteAffrows();
        }

        public List<ResProducts> ProductUnitsOnOrder()
        {
            // Null stock on order counts as 0, so only products with a positive quantity are
            // returned, largest first.
            return DBRes.fsql.Select<ResProducts>().Include(a => a.resCategories).Where(a => (a.UnitsOnOrder ?? 0) > 0).OrderByDescending(a => a.UnitsOnOrder).ToList();
        }
        public List<ResProducts> ProductUnitsOnOrderByCategory()
        {
            // Grouped by category name, then by quantity on order, largest first.
            return DBRes.fsql.Select<ResProducts>().Include(a => a.resCategories).Where(a => (a.UnitsOnOrder ?? 0) > 0).OrderBy(a => a.resCategories.CategoryName).OrderByDescending(a => a.UnitsOnOrder ?? 0).ToList();
        }
        #endregion

        public ResReportFull LoadReport(ReportOptions _reportOptions = null)
        {

            // With no options, the shared DBRes.Options object is used and its Status is
            // overwritten with the translated value.
            _reportOptions = _reportOptions ?? DBRes.Options;
            _reportOptions.Status = TransStatus(_reportOptions.Status);

            if (_reportOptions.IsReportHistory)
            {
                var list = LoadReportHistory(out var ivas, _reportOptions);
                return new ResReportFull
                {
                    报表类型 = _reportOptions.IsReportHistoryByDay ? 报表类型.按年月 : 报表类型.按年,
                    ResReport = list,
                    ResReportTotal = new List<ResReportTotal> { ReportTotal(list) },
                    IvaDetalles = 处理IvaDetalles(ivas)
                };
            }
            else
            {
                var list = LoadReportDay(out var ivas, _reportOptions);
                return new ResReportFull
                {
                    报表类型 = 报表类型.按月日,
                    ResReport = list,
                    ResReportTotal = new List<ResReportTotal> { ReportTotal(list) },
                    IvaDetalles = 处理IvaDetalles(ivas)
                };
            }
        }

        public static string TransStatus(string status)
        {
            // Only the four Spanish labels are translated. Any other value, including the Chinese
            // ones themselves, becomes the closed status. For example, "Pagando" gives the closing
            // status, but passing that result in again gives the closed status.
            return status switch
            {
                "Pagado" => "已结账",
                "Pagando" => "结账中",
                "En servicio" => "服务中",
                "Borrado" => "注销",
                _ => "已结账"
            };
        }
    }
}
