/*
 * Maps a row of the Categories table for FreeSql and Newtonsoft. Each setter changes the field
 * only when the value differs, then raises OnPropertyChanged from DataTableBase, so bound views
 * refresh only on real changes. The unique index makes the database reject a second row with the
 * same CategoryName. PhotoUrl is never stored; it is computed from CategoryName.
 */
using System;
using System.CodeDom;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.Diagnostics;
using System.Linq;
using Newtonsoft.Json;
namespace DORVOLIO.Models.Dto;
[FreeSql.DataAnnotations.Index("uk_CategoryName", "CategoryName", true)]
[JsonObject(MemberSerialization.OptIn)]
[FreeSql.DataAnnotations.Table(Name = "Categories", DisableSyncStructure = true)]
public class CategoriesBase : DataTableBase
{
	[JsonProperty]
	[FreeSql.DataAnnotations.Column(IsIdentity = true)]
	[DisplayName("ID")]
	public int CategoryID
	{
		get
		{
			return this._categoryID;
		}
		set
		{
			if (_categoryID != value)
			{
				_categoryID = value;
				OnPropertyChanged("CategoryID");
			}
		}
	}

	[JsonProperty]
	[FreeSql.DataAnnotations.Column(IsIgnore = true)]
	[DisplayName("图片")]
	public string PhotoUrl
	{
		get
		{
			// Builds the path from the name, with "/" swapped for "-" so the name can't add
			// folders: "Tools/Garden" gives "Category/Tools-Garden.jpg". A null name concatenates
			// as empty and gives "Category/.jpg".
			return "Category/" + CategoryName?.Replace("/", "-") + ".jpg";
		}
		set
		{
			// There is no backing field, so an assigned value is discarded. A differing value only
			// raises a notification, and the getter then returns the computed path again.
			if (!string.Equals(PhotoUrl, value, StringComparison.Ordinal))
			{
				OnPropertyChanged("PhotoUrl");
			}
		}
	}

	[Required(ErrorMessage = "{0}不能为空")]
	[JsonProperty]
	[FreeSql.DataAnnotations.Column(StringLength = 200)]
	[DisplayName("类别")]
	public string CategoryName
	{
		get
		{
			return this._categoryName;
		}
		set
		{
			if (!string.Equals(_categoryName, value, StringComparison.Ordinal))
			{
				_categoryName = value;
				// PhotoUrl is derived from this name, so listeners are told that it changed as
				// well.
				OnPropertyChanged("PhotoUrl");
				OnPropertyChanged("CategoryName");
			}
		}
	}

	[JsonProperty]
	[FreeSql.DataAnnotations.Column(StringLength = 200)]
	[DisplayName("顶级分类")]
	public string CategoryName2
	{
		get
		{
			return this._categoryName2;
		}
		set
		{
			if (!string.Equals(_categoryName2, value, StringComparison.Ordinal))
			{
				_categoryName2 = value;
				OnPropertyChanged("CategoryName2");
			}
		}
	}

	/// <summary>
	/// In FreeSql, a length of -1 asks for the provider's unbounded text type rather than a sized
	/// column.
	/// </summary>
	[JsonProperty]
	[FreeSql.DataAnnotations.Column(StringLength = -1)]
	[DisplayName("描述")]
	public string Description
	{
		get
		{
			return this._description;
		}
		set
		{
			if (!string.Equals(_description, value, StringComparison.Ordinal))
			{
				_description = value;
				OnPropertyChanged("Description");
			}
		}
	}

	[JsonProperty]
	[FreeSql.DataAnnotations.Column(StringLength = 200)]
	[DisplayName("预留功能")]
	public string Reserve_function
	{
		get
		{
			return this._reserveFunction;
		}
		set
		{
			if (!string.Equals(_reserveFunction, value, StringComparison.Ordinal))
			{
				_reserveFunction = value;
				OnPropertyChanged("Reserve_function");
			}
		}
	}

	[JsonProperty]
	[FreeSql.DataAnnotations.Column(StringLength = 3000)]
	[DisplayName("排序")]
	public string type1
	{
		get
		{
			return this._type1;
		}
		set
		{
			if (!string.Equals(_type1, value, StringComparison.Ordinal))
			{
				_type1 = value;
				OnPropertyChanged("type1");
			}
		}
	}

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private int _categoryID;

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private string _categoryName;

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private string _categoryName2;

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private string _description;

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private string _reserveFunction;

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private string _type1;
}
