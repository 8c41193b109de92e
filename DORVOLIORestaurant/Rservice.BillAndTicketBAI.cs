/*
 * Builds a restaurant order receipt and prints it, and checks or submits an order's registered
 * TicketBAI invoice to a remote service. The print method loads the order header, totals and
 * detail lines from the database. It picks a printer and line width, lays the lines out in
 * fixed-width columns and assembles logo, heading, details, totals and footer. The result goes
 * either to a preview callback or, in parts, to an ESC/POS printer. For every print type except
 * Whatsapp it also writes to the Orders table and updates dish quantities or print marks. The two
 * TicketBAI methods load the invoice record without returns, serialize the request twice (one copy
 * sent, one logged), call the remote service and return failures as response objects instead of
 * throwing.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Linq;
using System.IO;
using System.Data.SqlClient;
using System.Threading.Tasks;
using Newtonsoft.Json;
using DORVOLIO.Models.Restaurant;
using DORVOLIO.Models.Dto;
using DORVOLIO.Models;
using System.Linq.Expressions;
using DORVOLIO.Models.Entity;
using static DORVOLIO.TicketBAI.FacturasAlta;
using DORVOLIO.Services;
using FreeSql;
using System.Net.Http;
using ESC_POS_USB_NET.Printer;
using DORVOLIO.TicketBAI;

namespace DORVOLIO.Restaurant
{
    using PrintType = EnumsRes.PrintType;
    using ConfigKey = EnumsRes.ConfigKey;

    public partial class Rservice
    {
        /// <summary>
        /// 打印订单小票
        /// </summary>
        /// <param name="orderID"></param>
        /// <param name="prntype"></param>
        /// <param name="somethins"></param>
        /// <param name="forceEInvoice"></param>
        /// <param name="打印预览"></param>
        /// <returns></returns>
        public async Task<string> 打印小票ORDER服务回调(int orderID, PrintType prntype, PrintOptions somethins = null,
            bool forceEInvoice = false,
            Func<string, string, string, bool> 打印预览 = null)
        {

            //打印处理
            if (somethins.CustomerInfo == null)
            {
                // Customer info is looked up only when the caller did not supply it; every later
                // query uses somethins.OrderID rather than the orderID argument.
                somethins.CustomerInfo = GetCustomerInfo(orderID);
            }

            //单据类型 处理退货
            if (prntype != PrintType.Whatsapp)
            {
                // Whatsapp requests skip automatic printing and the FacturaID label query; all
                // other print types run both before the receipt is built.
                PrintAuto(orderID, false, false, somethins.MiniFace);
                SQL_quiry1($"SELECT CASE WHEN InvoiceLabel IS NOT NULL THEN ' [' + InvoiceLabel +']'  else '' end + case when FacturaID is not null then cast(FacturaID as varchar(max))  else '' end as FacturaID" +
                    $"  FROM Orders where OrderID={somethins.OrderID}");
            }

            #region 数据处理
            // The invoice number string is empty when FacturaID is null, and its length later
            // decides the printer choice and which heading is printed.
            var ordersDto2 = GetTicket(somethins.OrderID);
            string 发票号 = ordersDto2.FacturaID?.ToString() ?? "";
            string labelledFacturaID = "", tickBaiOrderPrintMsg = "", qrText = "", qrRest = "";
            if (GetConfigBool(ConfigKey.PrintInvoiceLabel))
            {
                // The query returns a value only for a positive FacturaID with a non-empty
                // InvoiceLabel, so a non-empty labelledFacturaID marks a labelled invoice and
                // selects the pre-bill heading below.
                labelledFacturaID = $"SELECT FacturaID  FROM Orders where OrderID={somethins.OrderID} and FacturaID>0 and DATALENGTH(InvoiceLabel)>0";
                labelledFacturaID = SQL_quiry1(labelledFacturaID);
            }

            // 处理票号 fills the TicketBAI print message, QR text and QR rest through ref parameters,
            // and only when a TicketBAI code is configured.
            if (!string.IsNullOrEmpty(S.TicketBAICode))
            {
                //ordersDto2.FacturaID取的是本地流水号不对
                处理票号(ref tickBaiOrderPrintMsg, somethins.OrderID, ref qrText, ref qrRest);

                // A forced e-invoice with no QR rest yet is exported first. On success 处理票号 runs
                // again so the QR fields reflect the new invoice. On failure the preview callback,
                // if any, gets the error text as its third argument and printing continues without
                // a QR.
                if (forceEInvoice && string.IsNullOrEmpty(qrRest))
                {
                    var resp = await 导出TicketBAI(somethins.OrderID, GetConfig(ConfigKey.BAITipoFactura), GetConfigInt(ConfigKey.BAIIVA) / 100);
                    if (resp.ErrorCode == 0)
                    {
                        var qr = resp.factura.qr;
                        处理票号(ref tickBaiOrderPrintMsg, somethins.OrderID, ref qrText, ref qrRest);
                    }
                    else
                    {
                        打印预览?.Invoke(null, null, "TicketBAI 电子发票错误:" + Environment.NewLine + resp.Error);
                    }
                }
            }

            //打印机检测
            string wholestr = "", prnTitle = "";

            // Default printer and a 48-character line; 选择打印机 may replace the printer name, title
            // and width, and is told to use the invoice printer only when there is an invoice
            // number and an invoice printer is configured.
            var PrinterName = G.CFG_Printer;

            var PrinterSet_CharNum = 48;

            选择打印机(prntype, 发票号.Length > 0 && G.CFG_PrinterInvoice.Length > 0, ref prnTitle, ref PrinterName, ref PrinterSet_CharNum);

            //纸小票格式化
            string tsplitdinner = "=".PadRight(PrinterSet_CharNum, '=') + Environment.NewLine,
            tsplit = "-".PadRight(PrinterSet_CharNum, '-') + Environment.NewLine;
            string prnNVlogo = "", 小票标题 = null, 小票日期桌台号 = null, tickHead = null;
            // The second argument is false only for Whatsapp, the same split used for every
            // database write in this method.
            decimal totalPrice = OrderTotal(somethins.OrderID, prntype != PrintType.Whatsapp);

            //NV加号
            if (somethins.PrnTicketFootNvLogo)
            {
                prnNVlogo = DORVOLIO.Services.Printer_ESC_POS.PrnNVlogo(prnNVlogo) + Environment.NewLine;
            }

            #endregion

            //收银的时候，缺少什么添加什么
            if (prntype != PrintType.Whatsapp)
            {
                // HisTotal is raised to SubTotal when it is lower or null, so it never stays below
                // the current subtotal.
                SQL_quiry1($"Update  Orders set  HisTotal=SubTotal where (HisTotal<SubTotal or HisTotal is null) and OrderID={somethins.OrderID}");
            }

            小票抬头(somethins, ref prnNVlogo, ref 小票标题, null, null);
            // The customer block is left out only when an e-invoice is forced and invoice info is
            // present, since that info is printed in its own framed block further down.
            if (!forceEInvoice || string.IsNullOrWhiteSpace(somethins.InvoiceInfo))
                抬头客户资料(somethins, tsplit, ref 小票标题, false);

            // Whatsapp uses the stored order date, which must be non-null; other types print the
            // current time in the configured format.
            var prnDate = prntype == PrintType.Whatsapp ? ordersDto2.OrderDate.Value.ToString("dd/MM/yyyy") : DateTime.Now.ToString(GetConfig(ConfigKey.PrnCnfigCustomDate));
            小票标题 = 小票标题 ?? "";
            小票标题 = 小票标题.PadRight(PrinterSet_CharNum, ' ') + Environment.NewLine + Environment.NewLine;
            小票日期桌台号 = GetConfig(ConfigKey.PrnCnfigDate) + prnDate;
            小票日期桌台号 = 小票日期桌台号.PadRight(PrinterSet_CharNum, ' ') + Environment.NewLine;

            // Heading precedence is an explicit Head, then a TicketBAI QR (which blanks both the
            // date line and the heading), then the pre-bill text for a labelled invoice or
            // whitespace-only InvoiceInfo, then the invoice number, then the order number.
            if (somethins.Head != null) tickHead = somethins.Head;
            else if (qrText != null && qrText.Length > 0)
            {
                小票日期桌台号 = "";
                tickHead = "";//小票头，不打印预约信息
            }
            else if (labelledFacturaID?.Length > 0 || somethins.InvoiceInfo != null && string.IsNullOrWhiteSpace(somethins.InvoiceInfo))
                tickHead = GetConfig(ConfigKey.PrintPreBill) + 发票号;
            else if (发票号.Length > 0)
                tickHead = GetConfig(ConfigKey.PrintInvoiceNo) + 发票号;
            else tickHead = GetConfig(ConfigKey.PrintOrderNo) + somethins?.OrderID;
            // A null heading stays null through the null-conditional, so only a newline is added.
            tickHead = tickHead?.PadRight(PrinterSet_CharNum, ' ') + Environment.NewLine;

            string tickStart = prnNVlogo;
            // With PrintTaxID off, both the logo start and the title are blanked, and the receipt
            // begins at the separator line.
            if (!GetConfigBool(ConfigKey.PrintTaxID))
            {
                tickStart = "";
                小票标题 = "";
            }


            var tickEnd = tsplitdinner;
            tickEnd += 小票标题;
            tickEnd += 小票日期桌台号;
            tickEnd += tickHead;

            if (!string.IsNullOrWhiteSpace(somethins.InvoiceInfo))
            {
                //抬头
                tickEnd += tsplit + somethins.InvoiceInfo + tsplit + Environment.NewLine;
            }

            #region 明细
            var detailstr = "";
            char cdetail = ' ';
            // The name column gets what remains after 4 quantity, 6 price and 6 total characters:
            // a 48-character line gives 32. The header row uses 5 for the price title, so it is
            // one character shorter than the detail rows.
            int detailmax = PrinterSet_CharNum - 4 - 6 - 6;

            detailstr += GetConfig(ConfigKey.PrnDetailTitle1).PadRight(4, cdetail);
            detailstr += GetConfig(ConfigKey.PrnDetailTitle2).PadRight(detailmax, cdetail);
            detailstr += GetConfig(ConfigKey.PrnDetailTitle3).PadRight(5, cdetail);
            detailstr += GetConfig(ConfigKey.PrnDetailTitle4).PadLeft(6, cdetail);
            detailstr += Environment.NewLine;
            detailstr += tsplit;
            int lincount = 0;
            var ticketDetailsList = GetTicketDetails(somethins.OrderID);
            // Each detail line also sets ProductName on the list item itself, so the tax summary
            // built later from ticketDetailsList sees the split and padded names.
            foreach (var a in ticketDetailsList)
            {
                lincount++;
                //数量
                if (prntype != PrintType.AllPrinters && prntype != PrintType.Whatsapp)
                    detailstr += a.PrnQty.GetValueOrDefault().ToString("F0").PadRight(4, cdetail);
                else
                    detailstr += a.Quantity.GetValueOrDefault().ToString("F0").PadRight(4, cdetail);

                //品名 单位
                if (a.ProductName.Contains("*"))
                {
                    // When both split options are on, SeparateStringNotSole wins and the left part
                    // is kept.
                    if (GetConfigBool(ConfigKey.SeparateStringNotSole))
                    {
                        //只拷贝*左边的数据
                        a.ProductName = GetNamePart(a.ProductName, 0);
                    }
                    else if (GetConfigBool(ConfigKey.SeparateStringPartition))
                    {
                        //只拷贝*右边的数据
                        a.ProductName = GetNamePart(a.ProductName, 1);
                    }
                }
                // Width is counted in bytes of the default encoding, so multi-byte characters take
                // more room. Longer names are cut to the first detailmax bytes.
                var byteCount = Encoding.Default.GetByteCount(a.ProductName);
                if (byteCount > detailmax)
                {
                    var chars = Encoding.Default.GetChars(Encoding.Default.GetBytes(a.ProductName), 0, detailmax);
                    a.ProductName = new string(chars).Replace("?", " ");//截断后无法显示的字符替换为空格
                }
                else
                {
                    string padding = " ";
                    try
                    {
                        // padding already holds one space and PadRight pads to a total length, so
                        // a name of exactly detailmax bytes still gets one trailing space.
                        padding = padding.PadRight(detailmax - byteCount, cdetail);
                    }
                    catch
                    {
                        try
                        {
                            padding = padding.PadRight(detailmax - byteCount, cdetail);
                        }
                        catch
                        {

                        }
                    }

                    // Example with detailmax 32: "Pollo" is 5 bytes and gets 27 spaces, filling
                    // the column to 32.
                    a.ProductName += padding;
                }
                detailstr += a.ProductName;


                //单价
                detailstr += a.UnitPrice.ToString("N2").PadLeft(6, cdetail);
                //金额
                detailstr += a.Total.ToString("N2").PadLeft(6, cdetail);
                detailstr += Environment.NewLine;

                // The checkout path corrects the dish quantity for each line. Other non-Whatsapp
                // types call 打印后取消对应标记 with the same order and type once per detail line.
                if (prntype != PrintType.Whatsapp)
                {
                    if (prntype == PrintType.AllPrinters)
                    {
                        //结账时修正数量
                        结账操作菜品数量(a.ProductID, (int)a.Quantity.GetValueOrDefault());
                    }
                    if (prntype != PrintType.AllPrinters)
                    {
                        //打印信息修正数量
                        打印后取消对应标记(somethins.OrderID, prntype);
                    }
                }


            }
            detailstr += tsplit;
            #endregion

            var orderType = "";
            string paymentType = "";
            string printerMsg = "";
            // Only AllPrinters sets orderType and paymentType; for other types orderType stays
            // empty, so the copy at the end is never printed for them.
            if (prntype == PrintType.AllPrinters)
            {
                orderType = "";
                // A null or unknown ShipType maps to takeaway, and the same fallback to cash
                // applies to PaymentType below.
                switch (somethins.ShipType ?? "takeaway")
                {
                    case "takeaway": orderType = "外卖"; break;
                    case "inside": orderType = "店内"; break;
                    case "takemyself": orderType = "自提"; break;
                    default: orderType = "外卖"; break;
                }


                paymentType = "";
                switch (somethins.PaymentType ?? "cash")
                {
                    case "cash": paymentType = "现金"; break;
                    case "vor": paymentType = "饭票"; break;
                    case "other": paymentType = "其他"; break;
                    default: paymentType = "现金"; break;
                }
                // Orders already marked 已结账 are not touched again. Otherwise the order is set to
                // 结账中, its dates are set to now, and SubTotal is set to the computed total.
                // Remark, ship type and payment type are passed as parameters and stored as empty
                // strings when null.
                var orderStatus = Startup.fsql.Select<ResOrders>().Where(a => a.OrderID == somethins.OrderID).First(a => a.Status);
                if (prntype != PrintType.Whatsapp && orderStatus != "已结账")
                {

                    var orderServiceTime = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
                    //更新数据库状态
                    string sql1 = $@"UPDATE Orders SET 
                                    [Status] = N'结账中',
                                    Remark = @Remark,
                                    ShipType = @ShipType,
                                    PaymentType = @PaymentType,
                                    OrderDate = '{DateTime.Now.Date}',
                                    RequiredDate = '{orderServiceTime}',
                                    SubTotal ={totalPrice}
                                    WHERE OrderID = {somethins.OrderID}";
                    Startup.fsql.Ado.ExecuteNonQuery(sql1, new
                    {
                        Remark = somethins.Remark ?? "",
                        ShipType = somethins.ShipType ?? "",
                        PaymentType = somethins.PaymentType ?? ""
                    });
                }

                // For the checkout print the footer lists order type, payment method, an optional
                // printer title and the remark.
                printerMsg = "Tipo：" + orderType + Environment.NewLine + "Metodo de pago： " + paymentType + Environment.NewLine +
                    (string.IsNullOrWhiteSpace(prnTitle) ? "" : " Impresion：") + prnTitle + Environment.NewLine + somethins.Remark;
            }
            else
            {
                printerMsg = (string.IsNullOrWhiteSpace(prnTitle) ? "" : "Impresion：") + prnTitle + Environment.NewLine + somethins.Remark;
            }

            //二维码打印
            try
            {
                // With a TicketBAI QR, the footer becomes the TicketBAI message, the QR rest and
                // an ESC/POS QR code. Without one, a tax summary is printed when tax printing is
                // on or an invoice number exists. Any exception here keeps the message built
                // above.
                if (qrText != null && qrText.Length > 0)
                {
                    tickBaiOrderPrintMsg = tickBaiOrderPrintMsg + qrRest + "\r\n";
                    tickBaiOrderPrintMsg = tickBaiOrderPrintMsg + Printer_ESC_POS.QrCode(qrText) + "\r\n\r\n";
                    printerMsg = tickBaiOrderPrintMsg;
                }
                else if (GetConfigBool(ConfigKey.IsTax) | 发票号.Length > 0)
                {
                    printerMsg = 单据税率(ticketDetailsList);
                }
            }
            catch
            {
            }

            printerMsg = 票脚(somethins, printerMsg);

            // A null discount is read as zero.
            var totalDiscount1 = Startup.fsql.Select<ResOrders>().Where(a => a.OrderID == somethins.OrderID).First(a => a.Discount ?? 0).ToDecimal();

            //实收
            var tickTotalV = totalDiscount1 == decimal.Zero ? "" : string.Format("{0}{1:N2}{2}{3}{4:N2}{5}", GetConfig(ConfigKey.PrnOriginalFee), totalPrice + totalDiscount1, Environment.NewLine, GetConfig(ConfigKey.PrnCnfigDiscount), totalDiscount1, Environment.NewLine);//无折扣则不打印折扣金额，实收金额
            //总计
            var tickTotalTotal = string.Format("{0}{1}{2:N2}{3}", tickTotalV, GetConfig(ConfigKey.PrnCnfigTotal), totalPrice, Environment.NewLine);


            // Only the last three digits of the order number are printed: 12345 prints 345, while
            // 42 prints 42 unchanged.
            if (GetConfigBool(ConfigKey.OrderNoInPrint))
            {
                //订单编号打印最后三位数
                string tickOrderId = somethins.OrderID.ToString();

                try
                {
                    tickTotalTotal += Environment.NewLine + GetConfig(ConfigKey.OrderNoInPrintName) + " : " +
                        (tickOrderId.Length > 3 ? tickOrderId.Substring(tickOrderId.Length - 3, 3) : tickOrderId) + Environment.NewLine;
                }
                catch
                {
                    tickTotalTotal += Environment.NewLine + GetConfig(ConfigKey.OrderNoInPrintName) + " : " + tickOrderId + Environment.NewLine;
                }
            }
            // The full text joins the same parts that are sent to the printer below, and it is
            // returned in both branches.
            wholestr = tickStart + tickEnd + detailstr + tickTotalTotal + Environment.NewLine + printerMsg;

            // The callback is called only when given; it returns true when it handles the output.
            // A false result or a missing callback sends the parts to the ESC/POS printer instead.
            // Takeaway copies tagged <Copia> follow in either path when PrintOrderCopy is set.
            if (打印预览 != null && 打印预览(wholestr, prnTitle, null))
            {
                if (GetConfigBool(ConfigKey.PrintOrderCopy) && orderType == "外卖") 打印预览(wholestr + "<Copia>", prnTitle, null);
                return wholestr;
            }
            else
            {
                DORVOLIO.Services.Printer_ESC_POS.PrnTicket(this, tickStart, tickEnd, detailstr, tickTotalTotal, printerMsg, PrinterName, "9100", true, true, false, 0);
                if (GetConfigBool(ConfigKey.PrintOrderCopy) && orderType == "外卖")
                {
                    DORVOLIO.Services.Printer_ESC_POS.PrnTicket(this, tickStart, tickEnd, detailstr, tickTotalTotal, printerMsg, PrinterName, "9100", true, true, false, 1, "<Copia>");
                }
                return wholestr;
            }
        }

        /// <summary>
        /// 根据OrderID查询已登记的TicketBAI发票是否已存在
        /// </summary>
        /// <param name="OrderID"></param>
        /// <param name="taxNumber"></param>
        /// <returns></returns>
        public async Task<FacturaExistRespone> 查询票据是否已存在(int OrderID, string taxNumber)
        {
            try
            {
                // Only a record whose TicketBAI response has ErrorCode 0 is checked remotely; a
                // missing record or response falls through to the "null" error below.
                var e_Invoice = 查询TicketBAI_不含退单(OrderID);
                if (e_Invoice?.ResponseTbai != null && e_Invoice?.ResponseTbai.ErrorCode == 0)
                {
                    var facturaExist = new FacturaExist()
                    {
                        titular = GetTitular(taxNumber),
                        factura = new FacturaInfo()
                        {
                            serie = e_Invoice.serie,
                            numero = Convert.ToInt32(e_Invoice.numero),
                            fecha = e_Invoice.ResponseTbai.factura.fecha,
                        },
                    };
                    // The setting copy is sent to the service, and the setting2 copy is only
                    // written to the console.
                    var jsonMsg = JsonConvert.SerializeObject(facturaExist, setting);
                    var jsonMsg2 = JsonConvert.SerializeObject(facturaExist, setting2);
                    Console.WriteLine(jsonMsg2.Green());
                    var info = await VerificarFactura(jsonMsg);
                    // A body that deserializes to null is reported as ErrorCodigo 1. Other
                    // exceptions, including a numero that is not an integer, are caught below.
                    var fasRetornoRespone = JsonConvert.DeserializeObject<FacturaExistRespone>(info);
                    if (fasRetornoRespone == null)
                        return new FacturaExistRespone() { ErrorCodigo = 1, ErrorDescripcion = "La operación falló, verifique la información. 操作失败,请检查." };
                    var replyJson = JsonConvert.SerializeObject(fasRetornoRespone, Formatting.Indented);
                    Console.WriteLine(replyJson.Orange());
                    return fasRetornoRespone;
                }
            }
            catch (Exception ex)
            {
                return new FacturaExistRespone() { ErrorCodigo = 1, ErrorDescripcion = ex.Message };
            }

            return new FacturaExistRespone() { ErrorCodigo = 1, ErrorDescripcion = "null" };
        }

        public async Task<FormatoRetornoRespone> 生成TicketBAI(int OrderID, string taxNumber)
        {
            try
            {
                //查询 对象
                var e_Invoice = 查询TicketBAI_不含退单(OrderID);
                if (e_Invoice == null)
                    return new FormatoRetornoRespone() { ErrorCodigo = 1, ErrorDescripcion = $"未查询到 OrderID: {OrderID}的发票信息" };
                // Only the file name of the stored XML URL is kept and resolved to a local path; a
                // missing file throws and ends in the catch.
                var fileName = Path.GetFileName(e_Invoice.ResponseTbai.xmlUrl);
                //找到 本地xml文件
                fileName = GetXmlRecievedPath(fileName);

                var xadesXml = File.ReadAllText(fileName);

                //xml转base64
                var xadesFile = TicketBAIUtils.StrToBase64Utf8(xadesXml);

                //拼接
                var jsonBase = new FormatoRetorno()
                {
                    titular = GetTitular(taxNumber),
                    sistemaInformatico = SIDark,
                    facturaEmitida = new FacturaBase64() { datosFacturaEmitida = xadesFile, firma = e_Invoice.HuellaInode },
                };
                var jsonMsg = JsonConvert.SerializeObject(jsonBase, setting);
                var jsonMsg2 = JsonConvert.SerializeObject(jsonBase, setting2);
                Console.WriteLine(jsonMsg2.Green());

                var info = await VeriactuFactura(jsonMsg);
                var fasRetornoRespone = JsonConvert.DeserializeObject<FormatoRetornoRespone>(info);
                if (fasRetornoRespone == null)
                    return new FormatoRetornoRespone() { ErrorCodigo = 1, ErrorDescripcion = $"La operación falló, verifique la información. 操作失败,请检查.\r\n{info}" };
                var replyJson = JsonConvert.SerializeObject(fasRetornoRespone, Formatting.Indented);
                Console.WriteLine(replyJson.Orange());
                //结果回写数据库
                e_Invoice.responserTbaiJson = replyJson;
                await EntityExtension.InsertReturnSnowflakeIdAsync(Startup.fsql, e_Invoice);
                await 备份数据库(); //修改发票保存，备份数据库
                return fasRetornoRespone;
            }
            catch (Exception ex)
            {
                // Only the description is set here, so ErrorCodigo keeps its default value, unlike
                // the other failure returns, which set it to 1.
                return new FormatoRetornoRespone() { ErrorDescripcion = ex.Message };
            }
        }
    }
}
