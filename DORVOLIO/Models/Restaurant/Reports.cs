using System;

namespace DORVOLIO.Models.Restaurant;

/// <summary>A row of a sales report: one ticket.</summary>
public class ResReport
{
	public string CustomerID { get; set; }
	public string ShipCity { get; set; }
	public int OrderID { get; set; }
	public string InvoiceLabel { get; set; }
	public int? FacturaID { get; set; }
	public DateTime? OrderDate { get; set; }
	public DateTime RequiredDate { get; set; }
	public string Status { get; set; }
	public decimal Cash { get; set; }
	public decimal VISA { get; set; }
	public decimal PayOthers { get; set; }
	public decimal Vouchers { get; set; }
	public decimal SubTotal { get; set; }
	public decimal HisTotal { get; set; }
	public string EInvoiceUUID { get; set; }
	public string EInvoiceNote { get; set; }
	public string EInvoiceNumber { get; set; }
	public string txtInvoice { get; set; }
	public string InvoiceTitle { get; set; }
	public string IvaDetalles { get; set; }
	/// <summary>Each row is one ticket, so the totals count tickets by summing this.</summary>
	public decimal TicketCount { get; set; } = 1;
	/// <summary>The checkout time as printed on Spanish reports.</summary>
	public string OrderDateStrES => RequiredDate.ToString("dd/MM/yyyy HH:mm:ss");
}

public class ResReportTotal
{
	public decimal TicketCount { get; set; }
	public decimal Cash { get; set; }
	public decimal VISA { get; set; }
	public decimal PayOthers { get; set; }
	public decimal Vouchers { get; set; }
	public decimal SubTotal { get; set; }
}
