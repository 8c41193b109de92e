using FreeSql.DataAnnotations;
using DORVOLIO.Models.Dto;

namespace DORVOLIO.Models.Restaurant;

/// <summary>A menu category (table Categories); PrintGroup orders them on tickets.</summary>
[Table(Name = "Categories", DisableSyncStructure = true)]
public class ResCategories : CategoriesBase
{
	public int? PrintGroup { get; set; }
}

/// <summary>
/// A product (table Products), key ProductID (NextProductCode gives the next one). UnitPrice2 is
/// the price for customer groups that use the second price; Option2 is the print area.
/// </summary>
[Table(Name = "Products", DisableSyncStructure = true)]
public class ResProducts
{
	[Column(IsPrimary = true)]
	public int ProductID { get; set; }
	[Column(StringLength = 50)]
	public string Parent { get; set; }
	[Column(StringLength = 50)]
	public string UserCode { get; set; }
	[Column(StringLength = 200)]
	public string ProductName { get; set; }
	[Column(StringLength = 200)]
	public string ProductName2 { get; set; }
	public int? CategoryID { get; set; }
	public decimal? UnitPrice { get; set; }
	public decimal? UnitPrice2 { get; set; }
	public decimal? Step { get; set; }
	public decimal? limitQty { get; set; }
	[Column(StringLength = 50)]
	public string Color { get; set; }
	public int? Option2 { get; set; }
	public int? UnitsOnOrder { get; set; }
	[Column(StringLength = -1)]
	public string Picture { get; set; }

	[Navigate(nameof(CategoryID))]
	public ResCategories resCategories { get; set; }
}

/// <summary>A product read from another POS's database for import.</summary>
public class ProductsImportRes
{
	public string CategoryName { get; set; }
	public string ProductName2 { get; set; }
	public float Tax { get; set; }
}

/// <summary>A queued task (table TaskList); a null Code means not done yet.</summary>
[Table(Name = "TaskList", DisableSyncStructure = true)]
public class TaskList
{
	[Column(IsIdentity = true, IsPrimary = true)]
	public int ID { get; set; }
	[Column(StringLength = -1)]
	public string Code { get; set; }
}
