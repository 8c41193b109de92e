/*
 * Cancels the TicketBAI invoice of an order. The order's stored TicketBAI record must show a
 * successful earlier submission. Its series, number and date, with the holder built from the tax
 * number, form a cancellation payload. The payload is sent as JSON through the string overload of
 * FacturaAnulacion, and the reply is logged as an E_Invoice row and returned. Every failure path
 * returns ErrorCodigo 1.
 */
using DORVOLIO.Models;
using DORVOLIO.Models.Entity;
using DORVOLIO.TicketBAI;
using FreeSql;
using Newtonsoft.Json;
using System;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml;
using static DORVOLIO.TicketBAI.FacturasAlta;

namespace DORVOLIO.Restaurant
{
    public partial class Rservice
    {
        public async Task<FormatoRetornoRespone> FacturaAnulacion(int OrderID, string taxNumber)
        {
            try
            {
                var orderInfo = 查询TicketBAI_不含退单(OrderID);
                // Only records whose earlier response has ErrorCode 0 go on to be cancelled.
                if (orderInfo?.ResponseTbai == null || orderInfo?.ResponseTbai?.ErrorCode != 0)
                {
                    return new FormatoRetornoRespone { ErrorCodigo = 1, ErrorDescripcion = "null" };
                }
                var Anu = new FormatoRetorno
                {
                    titular = GetTitular(taxNumber),
                    factura = new FacturaInfo
                    {
                        serie = orderInfo.serie,
                        numero = Convert.ToInt32(orderInfo.numero),
                        fecha = orderInfo.ResponseTbai.factura.fecha,
                    }
                };
                var json = JsonConvert.SerializeObject(Anu, setting);
                // The setting2 text is only printed, while the setting text is the one sent.
                var jsonForPrint = JsonConvert.SerializeObject(Anu, setting2);
                Console.WriteLine(jsonForPrint.Green());
                var response = await FacturaAnulacion(json);
                var reply = JsonConvert.DeserializeObject<FormatoRetornoRespone>(response);
                if (reply != null)
                {
                    jsonForPrint = JsonConvert.SerializeObject(reply, Newtonsoft.Json.Formatting.Indented);
                    var e = new E_Invoice
                    {
                        OrderID = OrderID,
                        CustomerName = "Retorno"
                    };

                    e.serie = reply.factura.serie ?? "";
                    e.numero = reply.factura.numero.ToString() ?? "";
                    e.Error = reply.factura.estado;
                    // A row is saved for every reply that parses, whatever its ErrorCodigo.
                    Startup.fsql.Insert<E_Invoice>().AppendData(e).ExecuteIdentity();
                    Console.WriteLine(jsonForPrint.Orange());
                    return reply;
                }
                return new FormatoRetornoRespone { ErrorCodigo = 1, ErrorDescripcion = "La operación falló, verifique la información. 操作失败,请检查." };
            }
            catch (Exception ex)
            {
                // The exception message becomes the returned ErrorDescripcion.
                return new FormatoRetornoRespone { ErrorCodigo = 1, ErrorDescripcion = ex.Message };
            }
        }
    }
}
