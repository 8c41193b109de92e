using System.Collections.Generic;
using DORVOLIO.Models.Restaurant;

namespace DORVOLIO.Models.Dto;

public enum 报表类型
{
	按年月,
	按年,
	按月日
}

/// <summary>
/// A report with its rows, its totals and the VAT summary of its e-invoices.
/// </summary>
public class ResReportFull
{
	public 报表类型 报表类型 { get; set; }
	public List<ResReport> ResReport { get; set; }
	public List<ResReportTotal> ResReportTotal { get; set; }
	public string IvaDetalles { get; set; }
}

/// <summary>
/// A kitchen-ticket line: an [Order Details] row joined with its product (Option2, the print
/// area) and category (PrintGroup).
/// </summary>
public class TicketCookDetails
{
	public string UserCode { get; set; }
	public string ProductName { get; set; }
	public string Remark { get; set; }
	public string Action { get; set; }
	public decimal? Quantity { get; set; }
	public decimal? PrnQty { get; set; }
	public int? Option2 { get; set; }
	public int? PrintGroup { get; set; }
}
