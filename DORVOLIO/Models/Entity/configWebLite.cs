/*
 * Reads just the key and value columns of the configWeb table, with no change notification. It
 * suits lookups that need only those two fields.
 */
using System;
using System.CodeDom;
using Newtonsoft.Json;

namespace DORVOLIO.Models.Entity
{
	[FreeSql.DataAnnotations.Table(Name = "configWeb", DisableSyncStructure = true)]
	public class configWebLite
	{
		[JsonProperty]
		[FreeSql.DataAnnotations.Column(StringLength = 128)]
		public string keyname
		{
			get
			{
				// Replace removes every "T-", not only a leading one: "T-Price" gives "Price", and
				// "AT-T-X" gives "AX".
				return this._keyname?.Replace("T-", "");
			}
			set
			{
				this._keyname = value;
			}
		}

		[JsonProperty]
		[FreeSql.DataAnnotations.Column(StringLength = 3000)]
		public string kevalue { get; set; }

		private string _keyname;
	}
}
