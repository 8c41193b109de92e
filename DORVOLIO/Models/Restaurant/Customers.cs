/*
 * Maps the Customers table, whose rows are desks, to three FreeSql entities that each read a
 * different subset of the same columns, and maps the CusGroupName table they link to through
 * CusGroup. Every mapped class sets DisableSyncStructure, so FreeSql leaves these tables as they
 * are and the lengths given here must agree with the existing schema.
 */
using System;
using FreeSql.DataAnnotations;

namespace DORVOLIO.Models.Restaurant;

/// <summary>
/// A customer, which is also a desk: table Customers, key CustomerID (the desk number).
/// CusGroup names its group in CusGroupName.
/// </summary>
[Table(Name = "Customers", DisableSyncStructure = true)]
public class ResCustomersLite
{
	/// <summary>
	/// A text key of up to 50 characters; the same value keys ResCustomersDto and ResCustomers, so
	/// all three classes address one row.
	/// </summary>
	[Column(IsPrimary = true, StringLength = 50)]
	public string CustomerID { get; set; }
	[Column(StringLength = 50)]
	public string username { get; set; }
	[Column(StringLength = 50)]
	public string password { get; set; }
	[Column(StringLength = 200)]
	public string CompanyName { get; set; }
	[Column(StringLength = 200)]
	public string Address { get; set; }
	[Column(StringLength = 100)]
	public string City { get; set; }
	[Column(StringLength = 20)]
	public string PostalCode { get; set; }
	[Column(StringLength = 50)]
	public string Phone { get; set; }
	[Column(StringLength = 50)]
	public string TaxNumber { get; set; }
	[Column(StringLength = 50)]
	public string Color { get; set; }
	/// <summary>
	/// Nullable: a desk outside any group has CusGroup null, and groupName then has nothing to
	/// load.
	/// </summary>
	public int? CusGroup { get; set; }

	/// <summary>
	/// Navigate ties CusGroup to CusGroupName's key CusGroupID, so a query can join or include the
	/// group here.
	/// </summary>
	[Navigate(nameof(CusGroup))]
	public CusGroupName groupName { get; set; }
}

/// <summary>A desk with the state of its open order (DeskInit).</summary>
[Table(Name = "Customers", DisableSyncStructure = true)]
public class ResCustomersDto
{
	[Column(IsPrimary = true, StringLength = 50)]
	public string CustomerID { get; set; }
	[Column(StringLength = 200)]
	public string CompanyName { get; set; }
	[Column(StringLength = 50)]
	public string Phone { get; set; }
	[Column(StringLength = 200)]
	public string Address { get; set; }
	[Column(StringLength = 100)]
	public string City { get; set; }
	public int? CusGroup { get; set; }

	[Navigate(nameof(CusGroup))]
	public CusGroupName groupName { get; set; }

	/// <summary>
	/// IsIgnore keeps these members out of FreeSql's reads and writes; they stay 0 or null until
	/// the code listing desks sets them.
	/// </summary>
	[Column(IsIgnore = true)]
	public string Status { get; set; }
	[Column(IsIgnore = true)]
	public int OrderID { get; set; }
	[Column(IsIgnore = true)]
	public DateTime? RequiredDate { get; set; }
	[Column(IsIgnore = true)]
	public string ShipType { get; set; }
	[Column(IsIgnore = true)]
	public decimal SubTotal { get; set; }
	[Column(IsIgnore = true)]
	public string ShipCustomerID { get; set; }
	[Column(IsIgnore = true)]
	public string ShipCustomerInfo { get; set; }
	[Column(IsIgnore = true)]
	public string ShipCustomerStr { get; set; }
}

/// <summary>A customer with its address, for invoices (table Customers).</summary>
[Table(Name = "Customers", DisableSyncStructure = true)]
public class ResCustomers
{
	/// <summary>
	/// Leaves out login, phone and group columns but adds Region; ResOrders.Customers navigates to
	/// this class through CustomerID.
	/// </summary>
	[Column(IsPrimary = true, StringLength = 50)]
	public string CustomerID { get; set; }
	[Column(StringLength = 200)]
	public string CompanyName { get; set; }
	[Column(StringLength = 50)]
	public string TaxNumber { get; set; }
	[Column(StringLength = 200)]
	public string Address { get; set; }
	[Column(StringLength = 20)]
	public string PostalCode { get; set; }
	[Column(StringLength = 100)]
	public string City { get; set; }
	[Column(StringLength = 100)]
	public string Region { get; set; }
}

/// <summary>
/// A customer group (table CusGroupName); UsePrice2 makes its desks use Products.UnitPrice2.
/// A group named 隐藏 is hidden.
/// </summary>
[Table(Name = "CusGroupName", DisableSyncStructure = true)]
public class CusGroupName
{
	[Column(IsIdentity = true, IsPrimary = true)]
	public int CusGroupID { get; set; }
	[Column(StringLength = 50)]
	public string CusGroupname { get; set; }
	public bool? UsePrice2 { get; set; }
}

/// <summary>
/// An unmapped flat copy of a group: UsePrice2 is a plain bool, so filling it from the nullable
/// column needs a value for null.
/// </summary>
public class CustomerGroupDto
{
	public int CusGroup { get; set; }
	public bool UsePrice2 { get; set; }
	public string CusGroupname { get; set; }
}
