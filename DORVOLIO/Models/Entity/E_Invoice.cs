using DORVOLIO.TicketBAI;
using FreeSql.DataAnnotations;

namespace DORVOLIO.Models.Entity;

/// <summary>
/// A TicketBAI e-invoice of an order (table E_Invoice): the request sent and the reply
/// received, stored as JSON. CustomerName "Retorno" marks a cancellation.
/// </summary>
[Table(Name = "E_Invoice", DisableSyncStructure = true)]
public class E_Invoice
{
	[Column(IsIdentity = true, IsPrimary = true)]
	public int ID { get; set; }
	public int OrderID { get; set; }
	[Column(StringLength = 200)]
	public string CustomerName { get; set; }
	[Column(StringLength = 50)]
	public string serie { get; set; }
	[Column(StringLength = 50)]
	public string numero { get; set; }
	[Column(StringLength = -1)]
	public string Error { get; set; }
	[Column(StringLength = 200)]
	public string UUID { get; set; }
	[Column(StringLength = -1)]
	public string Url { get; set; }
	[Column(StringLength = -1)]
	public string HuellaInode { get; set; }
	[Column(StringLength = -1)]
	public string responserTbaiJson { get; set; }
	public bool IsTicket { get; set; }
	[JsonMap]
	public FacturasAlta RequestTbai { get; set; }
	[JsonMap]
	public FacturasRespone ResponseTbai { get; set; }
}

/// <summary>The stock column of a product (table Products).</summary>
[Table(Name = "Products", DisableSyncStructure = true)]
public class Products
{
	[Column(IsPrimary = true)]
	public int ProductID { get; set; }
	public int? UnitsOnOrder { get; set; }
}
