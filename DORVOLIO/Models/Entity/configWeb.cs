/*
 * Holds one configuration entry as a key, a value of up to 3000 characters, a description, a
 * numeric type, a bit-only flag and a group. It has no Table attribute, so FreeSql uses the class
 * name as the table, the same table configWebLite names explicitly. Only members marked
 * JsonProperty are serialized, and every setter raises a notification only when the value differs.
 */
using System;
using System.Diagnostics;
using DORVOLIO.Models.Dto;
using Newtonsoft.Json;

namespace DORVOLIO.Models.Entity;

[JsonObject(MemberSerialization.OptIn)]
public class configWeb : DataTableBase
{
	[JsonProperty]
	[FreeSql.DataAnnotations.Column(IsIdentity = true)]
	public int ID
	{
		get
		{
			return this._id;
		}
		set
		{
			if (_id != value)
			{
				_id = value;
				OnPropertyChanged("ID");
			}
		}
	}

	[JsonProperty]
	[FreeSql.DataAnnotations.Column(StringLength = 128)]
	public string keyname
	{
		get
		{
			return this._keyname;
		}
		set
		{
			if (!string.Equals(_keyname, value, StringComparison.Ordinal))
			{
				_keyname = value;
				OnPropertyChanged("keyname");
			}
		}
	}

	[JsonProperty]
	[FreeSql.DataAnnotations.Column(StringLength = 3000)]
	public string kevalue
	{
		get
		{
			return this._kevalue;
		}
		set
		{
			if (!string.Equals(_kevalue, value, StringComparison.Ordinal))
			{
				_kevalue = value;
				OnPropertyChanged("kevalue");
			}
		}
	}

	[JsonProperty]
	[FreeSql.DataAnnotations.Column(StringLength = 128)]
	public string Descr
	{
		get
		{
			return this._descr;
		}
		set
		{
			if (!string.Equals(_descr, value, StringComparison.Ordinal))
			{
				_descr = value;
				OnPropertyChanged("Descr");
			}
		}
	}

	[JsonProperty]
	public int KeyType
	{
		get
		{
			return this._keyType;
		}
		set
		{
			if (_keyType != value)
			{
				_keyType = value;
				OnPropertyChanged("KeyType");
			}
		}
	}

	/// <summary>
	/// The type is nullable, but the getter maps null to false, so readers never see null. The
	/// setter compares the raw field: with the field at false, assigning null stores null and
	/// raises a notification, yet the getter still returns false.
	/// </summary>
	[JsonProperty]
	public bool? bitOnly
	{
		get
		{
			return _bitOnly ?? false;
		}
		set
		{
			if (_bitOnly != value)
			{
				_bitOnly = value;
				OnPropertyChanged("bitOnly");
			}
		}
	}

	[JsonProperty]
	[FreeSql.DataAnnotations.Column(StringLength = 128)]
	public string keyGroup
	{
		get
		{
			return this._keyGroup;
		}
		set
		{
			if (!string.Equals(_keyGroup, value, StringComparison.Ordinal))
			{
				_keyGroup = value;
				OnPropertyChanged("keyGroup");
			}
		}
	}

	private bool? _bitOnly = false;

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private int _id;

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private string _keyname;

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private string _kevalue;

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private string _descr;

	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private int _keyType;

	/// <summary>
	/// Starts empty rather than null, so a new entry that is never given a group reads as "".
	/// </summary>
	[DebuggerBrowsable(DebuggerBrowsableState.Never)]
	private string _keyGroup = "";
}
