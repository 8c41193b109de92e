using System;
using System.Collections.Generic;

namespace DORVOLIO.Models.Restaurant;

/// <summary>
/// An order as the e-invoice export reads it (Rservice.GetHeaderByID): PayType 4 is cash,
/// State 1 is not yet paid, TaxStatus 2 is without tax included.
/// </summary>
public class OrderHeader
{
	public int OrderID { get; set; }
	public int PayType { get; set; }
	public bool IsSent { get; set; }
	public int State { get; set; }
	public int TaxStatus { get; set; }
	public string TaxNumber { get; set; }
	public string CompanyName { get; set; }
	public string Address { get; set; }
	public DateTime CreationTime { get; set; }
	public string Qrcode { get; set; }
	public string UUID { get; set; }
	public string SerieNumero { get; set; }
	public List<OrderHeaderDetail> OrderTableDetail { get; set; } = new List<OrderHeaderDetail>();
}

/// <summary>A line of an OrderHeader; Price is the line amount, Tax a fraction.</summary>
public class OrderHeaderDetail
{
	public string ItemName { get; set; }
	public decimal Price { get; set; }
	public decimal Quantity { get; set; }
	public float? Tax { get; set; }
	public bool Equivalence { get; set; }
	public float? Equivalent { get; set; }
}
