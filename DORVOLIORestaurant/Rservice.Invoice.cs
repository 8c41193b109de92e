/*
 * Issues, cancels and checks TicketBAI invoices for restaurant orders, validates holder
 * credentials and customer tax numbers, and formats VAT summaries for printed receipts. The
 * invoice methods share one pattern: load the order header with GetHeaderByID, reject orders
 * failing payment and state checks, build a request whose titular comes from GetTitular, serialize
 * it, post it, and deserialize the reply. Issuing stores the reply through SaveEInvoice and marks
 * the header sent, which the cancel and existence checks require. 处理票号 and 处理IvaDetalles later
 * read the stored replies to print per-rate VAT tables.
 */
using DORVOLIO.Models.Entity;
using DORVOLIO.Models.Restaurant;
using DORVOLIO.TicketBAI;
using DORVOLIO.TicketBAI.FacturaAnula;
using DORVOLIO.TicketBAI.FacturaExist;
using static DORVOLIO.TicketBAI.FacturasAlta;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace DORVOLIO.Restaurant
{
    public partial class Rservice
    {
        /// <summary>
        /// Checks a customer's tax identity against the TicketBAI service, combining the holder
        /// from GetTitular with the customer's stored TaxNumber and CompanyName.
        /// </summary>
        public async Task<VerificationNIFRespone> 验证客户TicketBAI(int CustomerID, string taxNumber)
        {
            try
            {
                // 散客默认
                if (CustomerID == 1)
                {
                    // The -666 code tells the caller this is a plain ticket, and the service is
                    // not called at all.
                    return new VerificationNIFRespone() { ErrorCodigo = -666, ErrorDescripcion = "Es ticket" };
                }

                // First throws when no customer row matches, and the catch below turns that into
                // ErrorCodigo 1 with the exception message.
                var customer = Startup.fsql.Select<ResCustomers>().Where(a => a.CustomerID == CustomerID.ToString()).Take(1).ToList(a => new Comprobar()
                {
                    nif = a.TaxNumber,
                    nombre = a.CompanyName
                }).First();

                var datas = new VerificationNIF
                {
                    titular = GetTitular(taxNumber),
                    comprobar = customer
                };

                // data_str is the body actually posted, while json is only a second serialization
                // written to the console.
                string data_str = JsonConvert.SerializeObject(datas, setting);
                string json = JsonConvert.SerializeObject(datas, setting2);
                Console.WriteLine(json.Green());
                string result = await VerificationNIF(data_str);
                Console.WriteLine(result);

                // A null reply is reported as code 1 rather than returned, so callers never see a
                // null result.
                var result_ = JsonConvert.DeserializeObject<VerificationNIFRespone>(result);

                if (result_ == null)
                    return new VerificationNIFRespone() { ErrorCodigo = 1, ErrorDescripcion = "API return null" };

                json = JsonConvert.SerializeObject(result_, Formatting.Indented);
                Console.WriteLine(json.Orange());

                return result_;
            }
            catch (Exception e)
            {
                return new VerificationNIFRespone() { ErrorCodigo = 1, ErrorDescripcion = e.Message };
            }
        }

        /// <summary>
        /// Issues a simplified invoice for a settled, cash-paid order not yet sent, saves the
        /// reply, and on success stamps the order header so it is not issued again.
        /// </summary>
        public async Task<FacturasRespone> 导出TicketBAI(int OrderID, string taxNumber, float defaultTax = 0.21f)
        {
                // The checks run in order and the first failure returns code 1 without calling the
                // service: order missing, PayType not 4, IsSent already true, or State 1 (not yet
                // settled).
                var head = await GetHeaderByID(OrderID);
                if (head == null)
                    return new FacturasRespone() { ErrorCode = 1, ErrorDescripcion = "订单未找到" };

                if (head.PayType != 4)
                    return new FacturasRespone() { ErrorCode = 1, ErrorDescripcion = "需现金支付才能开发票" };

                if (head.IsSent)
                    return new FacturasRespone() { ErrorCode = 1, ErrorDescripcion = "发票已开，请勿多发" };

                if (head.State == 1)
                    return new FacturasRespone() { ErrorCode = 1, ErrorDescripcion = "该单尚未结账" };

                // Any TaxStatus other than 2 is treated as type 1.
                var taxType = head.TaxStatus == 2 ? 2 : 1;

                // Each order line becomes one detail whose total and taxable base are both the
                // line Price, with one VAT entry whose quota is zero.
                var head_details = head.OrderTableDetail.ToList(a => new Comprobar_Detalles
                {
                    descripcion = a.ItemName,
                    importe_total = a.Price,
                    base_imponible = a.Price,
                    cantidad = a.Quantity,
                    tipo_iva = ObjectUtils.DefaultValue(a.Tax, defaultTax),
                    IVADetalles = new List<IVADetalles>
                    {
                        new IVADetalles()
                        {
                           // The rate is a fraction scaled to a percentage, so 0.21 becomes tipo
                           // 21; the equivalence surcharge is set only when the line has
                           // Equivalence, otherwise 0.
                           cuota=decimal.Round(0M,2),
                           tipo = ObjectUtils.DefaultValue(a.Tax, defaultTax) * 100,
                           base_imponibleIVA = a.Price,
                           cuota_recargo_equivalencia = a.Equivalence ? ObjectUtils.DefaultValue(a.Equivalent, defaultTax) * 100 : 0
                        }
                    }
                });

                // CPE is 2 when TaxStatus is 2 or the order carries a tax number, and 1 otherwise;
                // for example TaxStatus 1 with TaxNumber "B123" gives 2, and with a blank
                // TaxNumber gives 1.
                var facturas = new FacturasAlta
                {
                    CPE = taxType == 2 ? 2 : (!string.IsNullOrWhiteSpace(head.TaxNumber) ? 2 : 1),
                    hash_encadenado = "",
                    idioma = "es",
                    madein = "{appname}",
                    titular = GetTitular(taxNumber),

                    comprobantes = new List<Comprobar>
                    {
                        new Comprobar()
                        {
                            // Blank order fields fall back to a generic NIF and the name
                            // "Cliente"; a blank address is sent as null.
                            nif=(!string.IsNullOrWhiteSpace(head.TaxNumber) ? head.TaxNumber : "00000000T"),
                            nombre=(!string.IsNullOrWhiteSpace(head.CompanyName) ? head.CompanyName : "Cliente"),
                            direccion= (!string.IsNullOrWhiteSpace(head.Address) ? head.Address : null),
                            Detalles = head_details.ToList()
                        }
                    }
                };

                // data_str is posted, and it is also returned in tbai when the reply cannot be
                // parsed, so the caller can inspect the payload.
                string data_str = JsonConvert.SerializeObject(facturas, setting);
                string json = JsonConvert.SerializeObject(facturas, setting2);
                Console.WriteLine(json.Green());

                // This point is outside any try, so exceptions from loading, building or posting
                // reach the caller.
                var result = await SaveFacturaSimplificada(data_str);
                var result_ = JsonConvert.DeserializeObject<FacturasRespone>(result);

                // A null reply is reported as an authentication failure.
                if (result_ == null)
                    return new FacturasRespone() { ErrorCode = 1, ErrorDescripcion = "La autenticación falló, verifique la configuración. 验证失败,请检查设置.", tbai = data_str };

            // The reply is saved whatever its ErrorCode; a failure while saving is only logged and
            // does not stop the header update below.
            try
            {
                await SaveEInvoice(head, result_);
            }
            catch (Exception e)
            {
                Console.WriteLine(e.ToString());
            }

            if (result_.ErrorCode == 0)
            {
                // The header is loaded again so the update starts from a fresh copy instead of the
                // one read before the service call.
                var orderHead = await GetHeaderByID(OrderID);

                if (orderHead == null)
                    return new FacturasRespone() { ErrorCode = 1, ErrorDescripcion = "未找到订单.", tbai = data_str };

                if (global.IsDownloadQRCode)
                {
                    // With QR download enabled, the image at result_.url is saved under the name
                    // serie-numero and embedded as a JPEG data URI.
                    orderHead.Qrcode = $"data:image/jpeg;base64,{DownloadSave(result_.url, $"{result_.serie}-{result_.numero}")}";
                }
                else
                    orderHead.Qrcode = "";

                // The huella must have at least four characters, or Substring throws; its last
                // four characters become SerieNumero.
                orderHead.UUID = result_.huella;
                orderHead.SerieNumero = orderHead.UUID.Substring(orderHead.UUID.Length - 4);
                // Setting IsSent makes any later call for this order stop at the IsSent check
                // above.
                orderHead.IsSent = true;
                await HeadModifyAsync(orderHead);

                json = JsonConvert.SerializeObject(result_, Formatting.Indented);
                Console.WriteLine(json.Orange());
            }

            return result_;
        }

        /// <summary>
        /// Cancels an issued invoice for an order, using the same payment and state checks as
        /// issuing but requiring IsSent to be true.
        /// </summary>
        public async Task<FormatoRetornoRespone> 删除发票TicketBAI(int OrderID, string taxNumber)
        {
            // Failure codes are 1 in each case: missing order, PayType not 4, invoice not yet
            // sent, or State 1.
            var head = await GetHeaderByID(OrderID);
            if (head == null)
                return new FormatoRetornoRespone() { ErrorCode = 1, ErrorDescripcion = "订单未找到" };

            if (head.PayType != 4)
                return new FormatoRetornoRespone() { ErrorCode = 1, ErrorDescripcion = "需现金支付才能开发票" };

            if (!head.IsSent)
                return new FormatoRetornoRespone() { ErrorCode = 1, ErrorDescripcion = "发票未开，无法删除" };

            if (head.State == 1)
                return new FormatoRetornoRespone() { ErrorCode = 1, ErrorDescripcion = "该单尚未结账" };

            var taxType = head.TaxStatus == 2 ? 2 : 1;

            // Details are built the same way as when issuing, except that the fallback rate is
            // fixed at 0.21 instead of taken from a parameter.
            var head_details = head.OrderTableDetail.ToList(a => new Comprobar_Detalles
            {
                descripcion = a.ItemName,
                importe_total = a.Price,
                base_imponible = a.Price,
                cantidad = a.Quantity,
                tipo_iva = ObjectUtils.DefaultValue(a.Tax, 0.21f),
                IVADetalles = new List<IVADetalles>
                    {
                        new IVADetalles()
                        {
                           cuota=decimal.Round(0M,2),
                           tipo = ObjectUtils.DefaultValue(a.Tax, 0.21f) * 100,
                           base_imponibleIVA = a.Price,
                           cuota_recargo_equivalencia = a.Equivalence ? ObjectUtils.DefaultValue(a.Equivalent, 0.21f) * 100 : 0
                        }
                    }
            });

            // The cancel request repeats the CPE rule and customer fallbacks used when issuing, so
            // the voided document carries the same identity data.
            var facturas = new FacturaAnulaParams
            {
                CPE = taxType == 2 ? 2 : (!string.IsNullOrWhiteSpace(head.TaxNumber) ? 2 : 1),
                hash_encadenado = "",
                idioma = "es",
                madein = "{appname}",
                titular = GetTitular(taxNumber),

                comprobantes = new List<Comprobar>
                    {
                        new Comprobar()
                        {
                            nif=(!string.IsNullOrWhiteSpace(head.TaxNumber) ? head.TaxNumber : "00000000T"),
                            nombre=(!string.IsNullOrWhiteSpace(head.CompanyName) ? head.CompanyName : "Cliente"),
                            direccion= (!string.IsNullOrWhiteSpace(head.Address) ? head.Address : null),
                            Detalles = head_details.ToList()
                        }
                    }
            };

            string data_str = JsonConvert.SerializeObject(facturas, setting);
            string json = JsonConvert.SerializeObject(facturas, setting2);
            Console.WriteLine(json.Green());

            // The reply is parsed as FormatoRetornoRespone; a null parse is reported as an
            // authentication failure with the payload in tbai.
            var result = await AnularFactura(data_str);
            var result_ = JsonConvert.DeserializeObject<FormatoRetornoRespone>(result);

            if (result_ == null)
                return new FormatoRetornoRespone() { ErrorCode = 1, ErrorDescripcion = "La autenticación falló, verifique la configuración. 验证失败,请检查设置.", tbai = data_str };

            // Only a successful cancellation is saved; the order header itself is not changed
            // here.
            if (result_.ErrorCode == 0)
            { // 保存数据库
                await SaveEInvoice(head, result_);

                json = JsonConvert.SerializeObject(result_, Formatting.Indented);
                Console.WriteLine(json.Orange());
            }

            return result_;
        }

        /// <summary>
        /// Asks the service whether the invoice for an issued, settled, cash-paid order exists,
        /// without saving anything or changing the order.
        /// </summary>
        public async Task<FacturaExistRespone> VerificarTicketBAIFactura(int OrderID, string taxNumber)
        {
            // The checks match the cancel method: the order must exist, be paid with PayType 4,
            // have IsSent set, and not be in State 1.
            var head = await GetHeaderByID(OrderID);
            if (head == null)
                return new FacturaExistRespone() { ErrorCode = 1, ErrorDescripcion = "订单未找到" };

            if (head.PayType != 4)
                return new FacturaExistRespone() { ErrorCode = 1, ErrorDescripcion = "需现金支付才能开发票" };

            if (!head.IsSent)
                return new FacturaExistRespone() { ErrorCode = 1, ErrorDescripcion = "发票未开，请勿验证" };

            if (head.State == 1)
                return new FacturaExistRespone() { ErrorCode = 1, ErrorDescripcion = "该单尚未结账" };

            var taxType = head.TaxStatus == 2 ? 2 : 1;

            var head_details = head.OrderTableDetail.ToList(a => new Comprobar_Detalles
            {
                descripcion = a.ItemName,
                importe_total = a.Price,
                base_imponible = a.Price,
                cantidad = a.Quantity,
                tipo_iva = ObjectUtils.DefaultValue(a.Tax, 0.21f),
                IVADetalles = new List<IVADetalles>
                    {
                        new IVADetalles()
                        {
                           cuota=decimal.Round(0M,2),
                           tipo = ObjectUtils.DefaultValue(a.Tax, 0.21f) * 100,
                           base_imponibleIVA = a.Price,
                           cuota_recargo_equivalencia = a.Equivalence ? ObjectUtils.DefaultValue(a.Equivalent, 0.21f) * 100 : 0
                        }
                    }
            });

            // The invoice reference is derived from the order's CreationTime together with the
            // ticket printing setting rather than from a stored number.
            var facturas = new FacturaExistParams
            {
                CPE = taxType == 2 ? 2 : (!string.IsNullOrWhiteSpace(head.TaxNumber) ? 2 : 1),
                hash_encadenado = "",
                idioma = "es",
                madein = "{appname}",
                titular = GetTitular(taxNumber),

                comprobar = head.CreationTime.GetInvoiceID(global.Ticket.InvoicePrinting)
            };

            string data_str = JsonConvert.SerializeObject(facturas, setting);
            string json = JsonConvert.SerializeObject(facturas, setting2);
            Console.WriteLine(json.Green());

            // The parsed reply is returned as is, including any non-zero ErrorCode from the
            // service.
            var result = await ExistFactura(data_str);
            var result_ = JsonConvert.DeserializeObject<FacturaExistRespone>(result);

            if (result_ == null)
                return new FacturaExistRespone() { ErrorCode = 1, ErrorDescripcion = "La autenticación falló, verifique la configuración. 验证失败,请检查设置.", tbai = data_str };

            return result_;
        }

        /// <summary>
        /// Checks only the holder credentials from GetTitular against the service, with no order or
        /// customer involved.
        /// </summary>
        public async Task<VerificationRespone> 验证资料TicketBAI(string taxNumber)
        {
            try
            {
                var datas = new Verifications
                {
                    titular = GetTitular(taxNumber)
                };

                string data_str = JsonConvert.SerializeObject(datas, setting);
                string json = JsonConvert.SerializeObject(datas, setting2);

                string result = await Verification(data_str);
                // Both a null reply and any exception are reported as ErrorCodigo 1, the latter
                // carrying the exception message.
                var result_ = JsonConvert.DeserializeObject<VerificationRespone>(result);

                if (result_ == null)
                    return new VerificationRespone() { ErrorCodigo = 1, ErrorDescripcion = "La autenticación falló, verifique la configuración. 验证失败,请检查设置." };

                json = JsonConvert.SerializeObject(result_, Formatting.Indented);
                Console.WriteLine(json.Orange());

                return result_;
            }
            catch (Exception ex)
            {
                return new VerificationRespone() { ErrorCodigo = 1, ErrorDescripcion = ex.Message };
            }
        }

        /// <summary>
        /// Builds the holder identity sent with every request; a blank value or the literal "demo"
        /// is replaced by a fallback, for the NIF and the TicketBAI code alike.
        /// </summary>
        private Titular GetTitular(string taxNumber)
        {
            // For example null, "  " and "demo" all yield the fallback NIF, while "B12345678" is
            // used unchanged.
            string _taxnumber = string.IsNullOrWhiteSpace(taxNumber) ? "00000000T" : (taxNumber == "demo" ? "00000000T" : taxNumber);
            string _code = string.IsNullOrWhiteSpace(appSetting.TicketBAICode) ? "YOUR_TICKETBAI_CODE" : (appSetting.TicketBAICode == "demo" ? "YOUR_TICKETBAI_CODE" : appSetting.TicketBAICode);

            return new Titular()
            {
                nif = _taxnumber,
                codigo = _code,
            };
        }

        /// <param name="strOutputData">最终打印数据</param>
        public void 处理票号(ref string strOutputData, int OrderID, ref string guidsn2, ref string UUID, string EInvoiceCertificationMark = null)
        {
            // Looks up the stored e-invoice for the order; if there is none, no reply, or a reply
            // with a non-zero ErrorCode, the method returns leaving every ref argument untouched.
            var einvoice = 查询TicketBAI_不含退单(OrderID);

            if (einvoice?.ResponseTbai == null || einvoice?.ResponseTbai?.ErrorCode != 0)
                return;

            // On success the caller receives the invoice UUID and its Url through the ref
            // parameters.
            UUID = einvoice.UUID;
            guidsn2 = einvoice.Url;

            // The title line depends on IsTicket: simplified invoice for tickets, full invoice
            // otherwise.
            ObjectUtils.AddNewLine(ref strOutputData, einvoice.IsTicket ? " - Factura Simplificada - " : " - Factura - ");
            ObjectUtils.AddNewLine(ref strOutputData, "Numero de factura : " + einvoice.serie + "/" + einvoice.numero);
            ObjectUtils.AddNewLine(ref strOutputData, "Fecha de factura : " + einvoice.ResponseTbai.factura.fecha + " " + einvoice.ResponseTbai.factura.hora);

            ObjectUtils.AddNewBlankLine(ref strOutputData);

            // When no rate carries an equivalence surcharge quota, a four-column table is printed;
            // otherwise two surcharge columns are added.
            if (einvoice.ResponseTbai.ivas.Sum(a => a.cuota_re) == 0)
            {
                // Column widths 3+1+8+8+10 give 30 characters per row and must match the
                // Format2Num widths in the row below.
                ObjectUtils.AddNewLine(ref strOutputData, "Tipo" + "   Base ".PadLeft(8) + "   IVA  ".PadLeft(8) + "   Total".PadLeft(10));
                foreach (var iva in einvoice.ResponseTbai.ivas.OrderBy(a => a.tipo_iva))
                {
                    ObjectUtils.AddNewLine(ref strOutputData, iva.tipo_iva.Format2Num(3, 0) + "%" + iva._base.Format2Num(8, 2) + iva.cuota_iva.Format2Num(8, 2) + iva.total.Format2Num(10, 2));
                }
            }
            else
            {
                // This layout uses widths 3+1+8+7+7+7+9, 42 characters per row, matching the
                // surcharge rows below.
                ObjectUtils.AddNewLine(ref strOutputData, "Tipo" + "  Base ".PadLeft(8) + " IVA ".PadLeft(7) + " REQ ".PadLeft(7) + " C.REQ".PadLeft(7) + " Total ".PadLeft(9));
                foreach (var iva in einvoice.ResponseTbai.ivas.OrderBy(a => a.tipo_iva))
                {
                    ObjectUtils.AddNewLine(ref strOutputData, iva.tipo_iva.Format2Num(3, 0) + "%" + iva._base.Format2Num(8, 2) + iva.cuota_iva.Format2Num(7, 2) + iva.tipo_re.Format2Num(7, 2) + iva.cuota_re.Format2Num(7, 2) + iva.total.Format2Num(9, 2));
                }
            }

            ObjectUtils.AddNewBlankLine(ref strOutputData);
            // The certification mark is set off by a blank line before and after it.
            ObjectUtils.AddNewLine(ref strOutputData, EInvoiceCertificationMark);
            ObjectUtils.AddNewBlankLine(ref strOutputData);
        }

        /// <summary>
        /// Merges the VAT lines of several stored invoices into one per-rate table for printing,
        /// returning an empty string when there is nothing to show.
        /// </summary>
        public string 处理IvaDetalles(List<string> ListEInvoiceUUID)
        {
            if (!ListEInvoiceUUID.Any())
                return "";

            var res = string.Empty;

            // Only invoices whose UUID is in the list are read, and rows whose CustomerName is
            // "Retorno" are excluded.
            var list = Startup.fsql.Select<E_Invoice>().Where(a => ListEInvoiceUUID.Contains(a.UUID) && a.CustomerName != "Retorno").ToList(a => a.ResponseTbai);

            if (!list.Any())
                return "";

            List<FacturasRespone.Iva> listIvas = new List<FacturasRespone.Iva>();

            // Replies with a non-zero ErrorCode are dropped before their VAT lines are flattened
            // into one list.
            list.Where(a => a.ErrorCode == 0).Select(a => a.ivas).ToList().ForEach(a => a.ForEach(b => listIvas.Add(b)));

            // Lines are merged per rate: amounts are summed and the surcharge rate takes the
            // largest value; for example two 21% lines with bases 10 and 5 give one 21% row with
            // base 15.
            var result = listIvas.GroupBy(a => a.tipo_iva).Select(a => new FacturasRespone.Iva
            {
                tipo_iva = a.Key,
                _base = a.Sum(b => b._base),
                cuota_iva = a.Sum(b => b.cuota_iva),
                tipo_re = a.Max(b => b.tipo_re),
                cuota_re = a.Sum(b => b.cuota_re),
                total = a.Sum(b => b.total)
            });

            // The same all-zero surcharge test as in 处理票号 picks between the 30- and 42-character
            // layouts, so both outputs line up alike.
            var withoutSurcharge = result.Sum(a => a.cuota_re) == decimal.Zero;

            if (withoutSurcharge)
                ObjectUtils.AddNewLine(ref res, "Tipo" + "   Base ".PadLeft(8) + "   IVA  ".PadLeft(8) + "   Total".PadLeft(10), false);
            else
                ObjectUtils.AddNewLine(ref res, "Tipo" + "  Base ".PadLeft(8) + " IVA ".PadLeft(7) + " REQ ".PadLeft(7) + " C.REQ".PadLeft(7) + " Total ".PadLeft(9), false);

            foreach (var iva in result.OrderBy(a => a.tipo_iva))
            {
                if (withoutSurcharge)
                    ObjectUtils.AddNewLine(ref res, iva.tipo_iva.Format2Num(3, 0) + "%" + iva._base.Format2Num(8, 2) + iva.cuota_iva.Format2Num(8, 2) + iva.total.Format2Num(10, 2));
                else
                    ObjectUtils.AddNewLine(ref res, iva.tipo_iva.Format2Num(3, 0) + "%" + iva._base.Format2Num(8, 2) + iva.cuota_iva.Format2Num(7, 2) + iva.tipo_re.Format2Num(7, 2) + iva.cuota_re.Format2Num(7, 2) + iva.total.Format2Num(9, 2));
            }

            return res;
        }

        #region Common

        /// <summary>
        /// A supplied forceCount is returned as is and the table is not counted.
        /// </summary>
        public long GetCustomersCount(int? forceCount = null) => forceCount ?? Startup.fsql.Select<ResCustomersLite>().Count();

        /// <summary>
        /// Loads customers for the list view, filtered by group and search text, sorted, and
        /// optionally capped at PageLimit rows.
        /// </summary>
        public List<ResCustomersLite> DeskLoad(MesasOptions _reportOptions)
        {
            // Search matches CustomerID, CompanyName or Phone anywhere in the text, but Address
            // only at its start; ordering by ID length and then by ID puts "9" before "10".
            var res = Startup.fsql.Select<ResCustomersLite>()
                             .Include(a => a.groupName)
                             .WhereIf(_reportOptions.CusGroupID.HasValue, a => a.CusGroup == _reportOptions.CusGroupID)
                             .WhereIf(!string.IsNullOrWhiteSpace(_reportOptions.Search), a => a.CustomerID.Contains(_reportOptions.Search) || a.Address.StartsWith(_reportOptions.Search) || a.CompanyName.Contains(_reportOptions.Search) || a.Phone.Contains(_reportOptions.Search))
                             .OrderBy(a => a.CustomerID.Length)
                             .OrderBy(a => a.CustomerID);

            // Without PageLimit every matching customer is returned.
            if (_reportOptions.PageLimit.HasValue)
                res = res.Limit(_reportOptions.PageLimit.Value);

            return res.ToList();
        }

        #endregion
    }
}
