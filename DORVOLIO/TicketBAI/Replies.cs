/*
 * Shapes that Newtonsoft.Json fills from the gateway's JSON replies; property names match the JSON
 * keys, and keys absent from a reply leave 0 or null. FacturasRespone is also stored whole in
 * E_Invoice.ResponseTbai, so changing its properties changes what stored rows read back.
 */
using System.Collections.Generic;
using Newtonsoft.Json;

namespace DORVOLIO.TicketBAI
{
	// Replies of the TicketBAI e-invoice gateway, read from its JSON. ErrorCode 0 is success.

	public class FacturasRespone
	{
		public int ErrorCode { get; set; }
		public string Error { get; set; }
		public string ErrorDescripcion { get; set; }
		public string tbai { get; set; }
		public string url { get; set; }
		public string serie { get; set; }
		public string numero { get; set; }
		public string huella { get; set; }
		public string xmlUrl { get; set; }
		/// <summary>
		/// These are null when a reply omits them, so readers check them before use.
		/// </summary>
		public Factura factura { get; set; }
		public List<Detalle> detalles { get; set; }
		public List<Iva> ivas { get; set; }

		public class Factura
		{
			public string serie { get; set; }
			public string numero { get; set; }
			public string qr { get; set; }
			public string tbai { get; set; }
			/// <summary>"Prueba" for the test environment.</summary>
			public string entorno { get; set; }
			public string fecha { get; set; }
			public string hora { get; set; }
		}

		public class Detalle
		{
			public decimal cantidad { get; set; }
		}

		public class Iva
		{
			public decimal tipo_iva { get; set; }
			/// <summary>
			/// base is a C# keyword, so the property is named _base and JsonProperty maps the JSON
			/// key onto it.
			/// </summary>
			[JsonProperty("base")]
			public decimal _base { get; set; }
			public decimal cuota_iva { get; set; }
			public decimal tipo_re { get; set; }
			public decimal cuota_re { get; set; }
			public decimal total { get; set; }
		}
	}

	public class FormatoRetornoRespone
	{
		/// <summary>
		/// Both error fields exist; whichever key a reply sends is filled and the other stays 0.
		/// </summary>
		public int ErrorCodigo { get; set; }
		public int ErrorCode { get; set; }
		public string ErrorDescripcion { get; set; }
		public string tbai { get; set; }
		public FacturaEstado factura { get; set; }

		public class FacturaEstado
		{
			public string serie { get; set; }
			public string numero { get; set; }
			public string estado { get; set; }
		}
	}

	public class FacturaExistRespone
	{
		public int ErrorCodigo { get; set; }
		public int ErrorCode { get; set; }
		public string ErrorDescripcion { get; set; }
		public string tbai { get; set; }
	}

	public class VerificationNIFRespone
	{
		public int ErrorCodigo { get; set; }
		public string ErrorDescripcion { get; set; }
	}

	public class VerificationRespone
	{
		public int ErrorCodigo { get; set; }
		public string ErrorDescripcion { get; set; }
	}
}
