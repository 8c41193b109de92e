using System;
using FreeSql.DataAnnotations;

namespace DORVOLIO.Models.Restaurant;

/// <summary>
/// An order (ticket) of a desk: table Orders, key OrderID (the next is the largest plus one).
/// Status is 服务中 (open), 结账中 (bill printed), 已结账 (paid) or 注销 (cancelled).
/// </summary>
[Table(Name = "Orders", DisableSyncStructure = true)]
public class ResOrders
{
	[Column(IsPrimary = true)]
	public int OrderID { get; set; }
	[Column(StringLength = 50)]
	public string CustomerID { get; set; }
	[Column(StringLength = 50)]
	public string Status { get; set; }
	public DateTime? OrderDate { get; set; }
	public DateTime? OrderTime { get; set; }
	public DateTime? RequiredDate { get; set; }
	public DateTime? ShippedDate { get; set; }
	[Column(StringLength = 50)]
	public string ShipType { get; set; }
	[Column(StringLength = 200)]
	public string ShipCity { get; set; }
	[Column(StringLength = 50)]
	public string ShipCustomerID { get; set; }
	[Column(StringLength = -1)]
	public string Remark { get; set; }
	[Column(StringLength = 50)]
	public string PayMode { get; set; }
	[Column(StringLength = 50)]
	public string PaymentType { get; set; }
	[Column(StringLength = 200)]
	public string InvoiceLabel { get; set; }
	[Column(StringLength = -1)]
	public string txtInvoice { get; set; }
	[Column(StringLength = 200)]
	public string EInvoiceUUID { get; set; }
	[Column(StringLength = -1)]
	public string EInvoiceNote { get; set; }
	[Column(StringLength = 200)]
	public string EInvoiceNumber { get; set; }
	public decimal? SubTotal { get; set; }
	public decimal? HisTotal { get; set; }
	public decimal? Cash { get; set; }
	public decimal? VISA { get; set; }
	public decimal? PayOthers { get; set; }
	public decimal? Vouchers { get; set; }
	/// <summary>Discount of the whole order, an amount taken off the total.</summary>
	public double? Discount { get; set; }
	/// <summary>Number of diners.</summary>
	public int? Body { get; set; }
	public int? FacturaID { get; set; }
	public int? AlbaranID { get; set; }
	public bool TaxInclude { get; set; }
	public bool IsPrinted { get; set; }
	public DateTime PrintedTime { get; set; }

	[Navigate(nameof(CustomerID))]
	public ResCustomers Customers { get; set; }
}

/// <summary>
/// A line of an order: table [Order Details]. Discount is a percentage, Tax a fraction (0.10 =
/// 10%). BaseTotal, TaxTotal and Total are worked out by the table from price, quantity,
/// discount and tax.
/// </summary>
[Table(Name = "Order Details", DisableSyncStructure = true)]
public class ResOrderDetails
{
	public int OrderID { get; set; }
	public int ProductID { get; set; }
	[Column(StringLength = 50)]
	public string UserCode { get; set; }
	[Column(StringLength = 200)]
	public string ProductName { get; set; }
	[Column(StringLength = 200)]
	public string Remark { get; set; }
	/// <summary>The print type still to print this line for (EnumsRes.PrintType name), or "".</summary>
	[Column(StringLength = 50)]
	public string Action { get; set; }
	public decimal? Quantity { get; set; }
	public decimal? PrnQty { get; set; }
	public decimal UnitPrice { get; set; }
	public decimal? PriceBase { get; set; }
	public float? Discount { get; set; }
	public float? Tax { get; set; }
	[Column(CanInsert = false, CanUpdate = false)]
	public decimal BaseTotal { get; set; }
	[Column(CanInsert = false, CanUpdate = false)]
	public decimal TaxTotal { get; set; }
	[Column(CanInsert = false, CanUpdate = false)]
	public decimal Total { get; set; }

	[Navigate(nameof(ProductID))]
	public ProductsLite ProductsLite { get; set; }
	/// <summary>The product's category, joined by the caller through ProductsLite.CategoryID.</summary>
	public ResCategories Category { get; set; }
}

/// <summary>
/// The columns of Products that order lines join to: category and print area (Option2).
/// </summary>
[Table(Name = "Products", DisableSyncStructure = true)]
public class ProductsLite
{
	[Column(IsPrimary = true)]
	public int ProductID { get; set; }
	public int? CategoryID { get; set; }
	public int? Option2 { get; set; }
}

/// <summary>
/// An archived order: table Orders_hitory, written by 存入历史报表 from paid orders.
/// </summary>
[Table(Name = "Orders_hitory", DisableSyncStructure = true)]
public class Orders_hitory
{
	public int OrderID { get; set; }
	[Column(StringLength = 50)]
	public string CustomerID { get; set; }
	public DateTime? OrderDate { get; set; }
	public DateTime? OrderTime { get; set; }
	public int? FacturaID { get; set; }
	public DateTime? RequiredDate { get; set; }
	public DateTime? ShippedDate { get; set; }
	[Column(StringLength = -1)]
	public string Remark { get; set; }
	public decimal? SubTotal { get; set; }
	[Column(StringLength = 50)]
	public string PayMode { get; set; }
	public decimal? Cash { get; set; }
	public decimal? VISA { get; set; }
	public decimal? PayOthers { get; set; }
	public int? Body { get; set; }
	public decimal? Vouchers { get; set; }
	[Column(StringLength = -1)]
	public string txtInvoice { get; set; }
	[Column(StringLength = 200)]
	public string EInvoiceUUID { get; set; }
	[Column(StringLength = -1)]
	public string EInvoiceNote { get; set; }
	[Column(StringLength = 200)]
	public string EInvoiceNumber { get; set; }
	[Column(StringLength = 200)]
	public string InvoiceLabel { get; set; }
	[Column(StringLength = 50)]
	public string ShipCustomerID { get; set; }
}

/// <summary>
/// An archived order line: table Orders_hitory_Details; OrderID holds the invoice number
/// (FacturaID) of its order. BaseTotal, TaxTotal and Total are worked out by the table.
/// </summary>
[Table(Name = "Orders_hitory_Details", DisableSyncStructure = true)]
public class Orders_hitory_Details
{
	public int OrderID { get; set; }
	[Column(StringLength = 50)]
	public string UserCode { get; set; }
	[Column(StringLength = 200)]
	public string ProductName { get; set; }
	public decimal Quantity { get; set; }
	public decimal UnitPrice { get; set; }
	public float? Discount { get; set; }
	public float? Tax { get; set; }
	[Column(CanInsert = false, CanUpdate = false)]
	public decimal BaseTotal { get; set; }
	[Column(CanInsert = false, CanUpdate = false)]
	public decimal TaxTotal { get; set; }
	[Column(CanInsert = false, CanUpdate = false)]
	public decimal Total { get; set; }
}

/// <summary>An order line summed for the ticket view (RefreshOrderDetalis).</summary>
public class ResOrdersDto
{
	public decimal? Quantity { get; set; }
	public string UserCode { get; set; }
	public string Remark { get; set; }
	public string Action { get; set; }
	public string ProductName { get; set; }
	public decimal? UnitPrice { get; set; }
	public decimal? PrnQty { get; set; }
	public int? PrintGroup { get; set; }
}

/// <summary>A menu entry with the quantity already ordered (OrdersMenu).</summary>
public class ResOrdersMenu
{
	public int ProductID { get; set; }
	public string UserCode { get; set; }
	public string ProductName { get; set; }
	public string ProductName2 { get; set; }
	public decimal? UnitPrice { get; set; }
	public int? CategoryID { get; set; }
	public decimal? Step { get; set; }
	public decimal? limitQty { get; set; }
	public string Color { get; set; }
	public decimal? Quantity { get; set; }
	public string Remark { get; set; }
	public string action { get; set; }
	public string Picture { get; set; }
	public string CategoryName { get; set; }
	public int? PrintGroup { get; set; }
}
