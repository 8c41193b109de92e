/*
 * Issues a TicketBAI invoice for a restaurant order and records it, and separately marks orders as
 * printed. NewTicketBAI reads the order's customer and detail lines through the shared
 * Startup.fsql instance and builds a FacturasAlta request. It stores that request in an E_Invoice
 * log row, sends it as JSON through FacturaAlta, and writes the returned series, number, UUID and
 * QR link back to both the log row and the order. Failures come back as a FacturasRespone with
 * ErrorCode 1 instead of being thrown. Print sets the printed flag and time on an order, inserting
 * a bare order row when no row matches.
 */
using FreeSql;
using FreeSql.DataAnnotations;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;

namespace DORVOLIO.Restaurant
{
    public partial class Rservice
    {
        /// <summary>
        /// Returns the parsed API response on success; on any failure it returns a new response
        /// with ErrorCode 1 and the exception message in Error.
        /// </summary>
        public async Task<DORVOLIO.TicketBAI.FacturasRespone> NewTicketBAI(int OrderID, string taxNumber, float defaultTax)
        {
            try
            {
                DORVOLIO.Models.Entity.E_Invoice _invoice = new DORVOLIO.Models.Entity.E_Invoice{OrderID = OrderID}; 
                // First() throws when no order has this ID, and the outer catch turns that into an
                // ErrorCode 1 response before anything is sent.
                var destinatario = Startup.fsql.Select<DORVOLIO.Models.Restaurant.ResOrders>()
                .Where(a=>a.OrderID == OrderID).Include(a=>a.Customers)
                .Take(1).ToList(a => new DORVOLIO.TicketBAI.FacturasAlta.Destinatario { CustomerID = 1, nombre = a.Customers.CompanyName, nif = a.Customers.TaxNumber,
                domicilio = a.Customers.Address, codigo_postal = a.Customers.PostalCode, localidad = a.Customers.City, provincia = a.Customers.Region, re = 0, detalles_con_iva = 1, TaxType = 2}).First();
                bool isTaxFree = false;
                // Tax becomes a percentage, so a stored or default rate of 0.21 becomes 21 before
                // atomTax maps it to tipo_iva.
                var data = Startup.fsql.Select<DORVOLIO.Models.Restaurant.ResOrderDetails>().Where(a => a.OrderID == OrderID).ToList(a => new { Quantity = (a.Quantity??0), ProductName = a.ProductName, UnitPrice = a.UnitPrice, PriceBase = a.PriceBase, Discount =Convert.ToDecimal(a.Discount), DiscountedPrice = a.UnitPrice * ((Convert.ToDecimal(a.Discount))) / 100, Tax = (a.Tax??defaultTax) * 100 });
                List<DORVOLIO.TicketBAI.FacturasAlta.Detalle> detalles =  new List<DORVOLIO.TicketBAI.FacturasAlta.Detalle>();
                data.ForEach(a =>
                {
                    // importe_total is UnitPrice times Quantity rounded to two places, for example
                    // 2.345 × 2 = 4.69. importe_unitario uses PriceBase, or 0 when it is null.
                    DORVOLIO.TicketBAI.FacturasAlta.Detalle detalle = new DORVOLIO.TicketBAI.FacturasAlta.Detalle()
                    {
                        articulo = a.ProductName,
                        cantidad = a.Quantity,
                        descripcion = a.ProductName,
                        importe_unitario = Math.Round(a.PriceBase ?? 0, 2),
                        descuento_porcentaje = a.Discount,
                        importe_total = Math.Round((a.UnitPrice * a.Quantity), 2),
                        tipo_iva = atomTax(a.Tax)
                    };
                    detalles.Add(detalle);
                });

                 DORVOLIO.TicketBAI.FacturasAlta factura_Alta = new DORVOLIO.TicketBAI.FacturasAlta
                    {
                        titular = GetTitular(taxNumber),
                        factura = new DORVOLIO.TicketBAI.FacturasAlta.Factura(),
                        detalles = detalles
                    };
                    // A NIF longer than five characters makes this a full invoice with the
                    // customer attached as recipient. A missing or short NIF such as "B123" issues
                    // a ticket without a recipient and flags the log row with IsTicket.
                    if (!string.IsNullOrEmpty(destinatario.nif) && destinatario.nif.Length > 5)
                    {
                        factura_Alta.factura.FacturaTipo = DORVOLIO.TicketBAI.FacturasAlta.FacturaTipo.Factura;
                        factura_Alta.destinatario = destinatario;
                    }
                    else
                    {
                        factura_Alta.factura.FacturaTipo = DORVOLIO.TicketBAI.FacturasAlta.FacturaTipo.Ticket;
                        _invoice.IsTicket = true;
                    }
                    factura_Alta.factura.detalles_con_iva = destinatario.detalles_con_iva;
                    _invoice.CustomerName = destinatario.nombre;
                    _invoice.RequestTbai = factura_Alta;
                    // Sets the order's UUID to "0" before the call. If any later step fails, the
                    // order keeps "0" rather than a previous UUID.
                    Startup.fsql.Update<DORVOLIO.Models.Restaurant.ResOrders>()
                    .Set(a => a.EInvoiceUUID, "0").Where(a => a.OrderID == OrderID).ExecuteAffrows();
                // The log row is inserted first, so the request is stored and has an ID even if
                // the HTTP call or parsing fails.
                try
                {
                    //保存日志
                    var id = Startup.fsql.Insert<DORVOLIO.Models.Entity.E_Invoice>().AppendData(_invoice).ExecuteIdentity();
                    _invoice.ID = (int)id;

                    // The JSON uses the shared `setting` serializer options, and the reply text is
                    // parsed back as a FacturasRespone.
                    var JsonParam = Newtonsoft.Json.JsonConvert.SerializeObject(factura_Alta, setting);
                    var response = await FacturaAlta(JsonParam);
                    var res = Newtonsoft.Json.JsonConvert.DeserializeObject<DORVOLIO.TicketBAI.FacturasRespone>(response);
                    if (res == null)
                    {
                        return new DORVOLIO.TicketBAI.FacturasRespone { ErrorCode = 1, Error = "API return null" };
                    }
                    _invoice.ResponseTbai = res;
                    // A test-environment reply gets a "Prueba-" prefix. Entorno "Prueba" with
                    // serie "A" gives "Prueba-A", and the order number then becomes "Prueba-A/15"
                    // for numero 15.
                    _invoice.serie = (res.factura.entorno == "Prueba" ? "Prueba-" : "") + res.factura.serie;
                    _invoice.numero = res.factura.numero.ToString();
                    _invoice.UUID = res.factura.tbai;
                    _invoice.HuellaInode = res.huella;
                    _invoice.Url = res.factura.qr;
                    _invoice.Error = res.Error;
                    Startup.fsql.Update<DORVOLIO.Models.Entity.E_Invoice>().SetSource(_invoice).ExecuteAffrows();
                    // Writes the response object again to the row matched by the identity returned
                    // from the insert.
                    Startup.fsql.Update<DORVOLIO.Models.Entity.E_Invoice>()
                    .Set(a => a.ResponseTbai == res).Where(a => a.ID == id).ExecuteAffrows();//保存返回值

                    // Copies the UUID, the "serie/numero" string and any API error text onto the
                    // order itself.
                    Startup.fsql.Update<DORVOLIO.Models.Restaurant.ResOrders>()
                    .Set(a => a.EInvoiceUUID, _invoice.UUID)
                    .Set(a => a.EInvoiceNumber, _invoice.serie + "/" + _invoice.numero)
                     .Set(a => a.EInvoiceNote, res.Error)
                    .Where(a => a.OrderID == OrderID).ExecuteAffrows();

                    // Console summary in a coloured region that is disposed after the block; the
                    // sums assume the reply's detalles and ivas lists are present.
                    using (var c = ColoredTextRegion.Create(s => s.Orange().Bright()))
                    {
                        Console.WriteLine("发票:");
                        Console.WriteLine("     ID: "+res.factura.numero+" ");
                        Console.WriteLine("     QR: "+res.factura.qr+" ");
                        Console.WriteLine("     TBAI: "+res.factura.tbai+" ");
                        Console.WriteLine($"     数量: {res.detalles.Sum(a => a.cantidad)} ");
                        Console.WriteLine($"     税: {res.ivas.Sum(a => a.cuota_iva)} ");
                        Console.WriteLine($"     _base: {res.ivas.Sum(a => a._base)} ");
                        Console.WriteLine($"     tipo_iva: {res.ivas.Sum(a => a.tipo_iva)} ");
                    }
                    return res;
                }
                catch (Exception ex)
                {
                    // Records the failure message on the log row created above and on the order,
                    // so both show why issuing failed.
                    Startup.fsql.Update<DORVOLIO.Models.Entity.E_Invoice>()
                    .Set(a => a.Error == ex.Message)
                    .Where(a => a.ID == _invoice.ID).ExecuteAffrows();

                    Startup.fsql.Update<DORVOLIO.Models.Restaurant.ResOrders>()
                    .Set(a => a.EInvoiceNote == ex.Message)
                    .Where(a => a.OrderID == OrderID).ExecuteAffrows();
                    return new DORVOLIO.TicketBAI.FacturasRespone { ErrorCode = 1, Error = ex.Message };
                }
            }
            catch (Exception ex)
            {
                // Reached for failures before the log row exists, such as a missing order or a
                // failed query.
                return new DORVOLIO.TicketBAI.FacturasRespone { ErrorCode = 1, Error = ex.Message };
            }
        }

         /// <summary>
         /// As an async void method, callers cannot await it, and exceptions are only written to
         /// the console.
         /// </summary>
         public async void Print(int orderID, EnumsRes.PrintType prntype)
        {
            try
            {
                // Tries an update first and uses the affected-row count to decide whether the
                // order row exists.
                int count = await Startup.fsql.Update<DORVOLIO.Models.Restaurant.ResOrders>().Where(a => a.OrderID == orderID)
                .Set(a => a.IsPrinted, true)
                .Set(a => a.PrintedTime, DateTime.Now)
                .ExecuteAffrowsAsync();
                // No row updated means no order with this ID, so a minimal row holding only the ID
                // and the print fields is inserted.
                if (count == 0)
                {
                    Startup.fsql.Insert<DORVOLIO.Models.Restaurant.ResOrders>().AppendData(new DORVOLIO.Models.Restaurant.ResOrders { OrderID = orderID, IsPrinted = true, PrintedTime = DateTime.Now })
                       .NoneParameter().ExecuteAffrows();
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
            return;
        }
    }
}
