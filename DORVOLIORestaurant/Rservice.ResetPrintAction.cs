/*
 * Clears the print marker on one order's detail rows. Every ResOrderDetails row of the given order
 * whose Action equals the print type's name gets an empty Action and a PrnQty of zero, written
 * through the shared Startup.fsql instance.
 */
using DORVOLIO.Models;
using DORVOLIO.Models.Configs;
using DORVOLIO.Models.Restaurant;
using FreeSql;
using LabelManager2;
using Microsoft.Extensions.Configuration;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using Newtonsoft.Json.Linq;
using Newtonsoft.Json.Serialization;
using System;
using System.Data;
using System.Drawing.Printing;
using System.Linq;
using System.Runtime.ConstrainedExecution;
using System.Security.Cryptography;

namespace DORVOLIO.Restaurant
{
    public partial class Rservice
    {
		private async void ResetPrintAction(int orderID, EnumsRes.PrintType prntype)
		{
			// The enum name is computed once before the query, so the Where expression compares
			// Action with a plain string variable.
			var prntypestr=prntype.ToString();
			// If this is the first use of Startup.fsql, this access also builds the instance and
			// runs the database upgrade.
			await Startup.fsql.Update<ResOrderDetails>()
				.Set(a => a.Action == "")
				.Set(a => a.PrnQty == 0)
				.Where(a => a.OrderID == orderID && a.Action == prntypestr)
				.ExecuteAffrowsAsync();
		}
    }
}
