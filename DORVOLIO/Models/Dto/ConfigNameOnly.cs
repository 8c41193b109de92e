/*
 * Reads only the ID, user name and hidden flag from the Config table. DisableSyncStructure stops
 * FreeSql from altering that table to match this class. Setters notify only on actual changes.
 * Unlike CategoriesBase and configWeb, it has no opt-in JsonObject attribute, so Newtonsoft's
 * default member selection applies.
 */
using System;
using System.CodeDom;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.Diagnostics;
using Newtonsoft.Json;
namespace DORVOLIO.Models.Dto;
[FreeSql.DataAnnotations.Table(Name = "Config", DisableSyncStructure = true)]
public class ConfigNameOnly : DataTableBase
{
	[JsonProperty]
	[FreeSql.DataAnnotations.Column(IsIdentity = true)]
	[DisplayName("编号")]
	public int EmployeeID
	{
		get
		{
			return this._employeeID;
		}
		set
		{
			if (_employeeID != value)
			{
				_employeeID = value;
				OnPropertyChanged("EmployeeID");
			}
		}
	}

	[JsonProperty]
	[FreeSql.DataAnnotations.Column(StringLength = 50)]
	[DisplayName("用户名")]
	public string UserID
	{
		get
		{
			return this._userID;
		}
		set
		{
			if (!string.Equals(_userID, value, StringComparison.Ordinal))
			{
				_userID = value;
				OnPropertyChanged("UserID");
			}
		}
	}

	/// <summary>
	/// No Column attribute is given, so FreeSql maps this by property name with its default bool
	/// column type.
	/// </summary>
	[JsonProperty]
	[DisplayName("隐藏")]
	public bool User_hide
	{
		get
		{
			return this._userHide;
		}
		set
		{
			if (_userHide != value)
			{
				_userHide = value;
				OnPropertyChanged("User_hide");
			}
		}
	}

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private int _employeeID;

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private string _userID;

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private bool _userHide;
}
