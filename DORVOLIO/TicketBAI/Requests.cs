/*
 * Shapes the program fills and serializes as bodies of gateway requests: FacturasAlta registers an
 * invoice, FormatoRetorno cancels or submits one, and FacturaExist, VerificationNIF and
 * Verifications put questions to the gateway. Every top-level request shape carries a Titular.
 * FacturasAlta is also stored in E_Invoice.RequestTbai as JSON, so renaming its properties changes
 * both the body sent and what stored rows read back.
 */
using System.Collections.Generic;

namespace DORVOLIO.TicketBAI
{
	// Requests to the TicketBAI e-invoice gateway, serialized to JSON as the gateway names its
	// fields.

	public class Titular
	{
		public string nif { get; set; }
		public string codigo { get; set; }
	}

	/// <summary>An invoice to register (/factura/alta).</summary>
	public class FacturasAlta
	{
		public Titular titular { get; set; }
		public Factura factura { get; set; }
		public List<Detalle> detalles { get; set; }
		public Destinatario destinatario { get; set; }
		public int CPE { get; set; }
		public string hash_encadenado { get; set; }
		public string idioma { get; set; }
		public string madein { get; set; }
		public List<Comprobar> comprobantes { get; set; }

		/// <summary>
		/// Members take 0 and 1 by position, so reordering them changes the number written whenever
		/// the enum is serialized as a number.
		/// </summary>
		public enum FacturaTipo
		{
			Factura,
			Ticket
		}

		public class Factura
		{
			public FacturaTipo FacturaTipo { get; set; }
			public int detalles_con_iva { get; set; }
		}

		public class Destinatario
		{
			/// <summary>
			/// An int here, while the Customers table keys desks by text, so a desk key has to be
			/// converted to fill it.
			/// </summary>
			public int CustomerID { get; set; }
			public string nombre { get; set; }
			public string nif { get; set; }
			public string domicilio { get; set; }
			public string codigo_postal { get; set; }
			public string localidad { get; set; }
			public string provincia { get; set; }
			public int re { get; set; }
			public int detalles_con_iva { get; set; }
			public int TaxType { get; set; }
		}

		public class Detalle
		{
			public string articulo { get; set; }
			public string descripcion { get; set; }
			public decimal cantidad { get; set; }
			public decimal importe_unitario { get; set; }
			/// <summary>
			/// ResOrderDetails keeps Discount as a percentage already, but its Tax is a fraction,
			/// so a 0.10 rate is sent as 10 in tipo_iva.
			/// </summary>
			public decimal descuento_porcentaje { get; set; }
			public decimal importe_total { get; set; }
			/// <summary>VAT rate in percent.</summary>
			public decimal tipo_iva { get; set; }
		}

		/// <summary>Asks whether a registered invoice exists (/factura/datos).</summary>
		public class FacturaExist
		{
			public Titular titular { get; set; }
			public FacturaInfo factura { get; set; }
		}
	}

	/// <summary>Names a registered invoice.</summary>
	public class FacturaInfo
	{
		public string serie { get; set; }
		/// <summary>
		/// An int here but a string in the gateway's replies, so a reply's numero must be parsed to
		/// name the same invoice again.
		/// </summary>
		public int numero { get; set; }
		public string fecha { get; set; }
	}

	public class FacturaBase64
	{
		/// <summary>
		/// Plain strings; nothing here builds or checks their content, so the caller supplies them
		/// ready to send.
		/// </summary>
		public string datosFacturaEmitida { get; set; }
		public string firma { get; set; }
	}

	/// <summary>Describes the invoicing software to the gateway.</summary>
	public class SistemaInformatico
	{
		public string nombre { get; set; }
		public string version { get; set; }
	}

	/// <summary>Cancels (/factura/anulacion) or submits the signed XML of an invoice.</summary>
	public class FormatoRetorno
	{
		public Titular titular { get; set; }
		public FacturaInfo factura { get; set; }
		public SistemaInformatico sistemaInformatico { get; set; }
		public FacturaBase64 facturaEmitida { get; set; }
	}

	/// <summary>A customer whose tax number is checked, with the lines of its invoice.</summary>
	public class Comprobar
	{
		public string nif { get; set; }
		public string nombre { get; set; }
		public string direccion { get; set; }
		public List<Comprobar_Detalles> Detalles { get; set; }
	}

	public class Comprobar_Detalles
	{
		public string descripcion { get; set; }
		public decimal importe_total { get; set; }
		public decimal base_imponible { get; set; }
		public decimal cantidad { get; set; }
		/// <summary>
		/// Rates here are float, like ResOrderDetails.Tax, while amounts are decimal, so a decimal
		/// rate needs a cast, for example (float)10m.
		/// </summary>
		public float tipo_iva { get; set; }
		public List<IVADetalles> IVADetalles { get; set; }
	}

	public class IVADetalles
	{
		public decimal cuota { get; set; }
		public float tipo { get; set; }
		public decimal base_imponibleIVA { get; set; }
		public float cuota_recargo_equivalencia { get; set; }
	}

	public class VerificationNIF
	{
		public Titular titular { get; set; }
		public Comprobar comprobar { get; set; }
	}

	public class Verifications
	{
		public Titular titular { get; set; }
	}
}

namespace DORVOLIO.TicketBAI.FacturaAnula
{
	/// <summary>
	/// Titular and Comprobar resolve to DORVOLIO.TicketBAI because this namespace sits inside it;
	/// unlike FormatoRetorno it carries no FacturaInfo.
	/// </summary>
	public class FacturaAnulaParams
	{
		public int CPE { get; set; }
		public string hash_encadenado { get; set; }
		public string idioma { get; set; }
		public string madein { get; set; }
		public Titular titular { get; set; }
		public List<Comprobar> comprobantes { get; set; }
	}
}

namespace DORVOLIO.TicketBAI.FacturaExist
{
	public class FacturaExistParams
	{
		/// <summary>
		/// The same four header fields as FacturasAlta and FacturaAnulaParams, but comprobar below
		/// is one string instead of a list.
		/// </summary>
		public int CPE { get; set; }
		public string hash_encadenado { get; set; }
		public string idioma { get; set; }
		public string madein { get; set; }
		public Titular titular { get; set; }
		/// <summary>The invoice ID (series and creation time) of the invoice asked for.</summary>
		public string comprobar { get; set; }
	}
}
