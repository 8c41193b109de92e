/*
 * Each database test gets a fresh SQLite file in the temp folder. The constructor points the
 * static Startup connection string at that file, drops any cached Startup._fsql and loads
 * settings. Dispose removes the file afterwards. The "Db" collection runs these tests one at a
 * time because they all share that static state. The helpers add a product through the service, or
 * insert an order line straight into the table.
 */
using System;
using System.IO;
using DORVOLIO.Models.Restaurant;
using DORVOLIO.Restaurant;
using Xunit;

namespace CsTests
{
    /// <summary>
    /// Parallel runs are turned off because Startup.connstr and Startup._fsql are static and shared
    /// by every test.
    /// </summary>
    [CollectionDefinition("Db", DisableParallelization = true)]
    public class DbCollection { }

    /// <summary>Each test gets a new SQLite file: Startup.connstr points the library at it, UpdateDB makes the tables.</summary>
    [Collection("Db")]
    public abstract class DbTest : IDisposable
    {
        protected readonly Rservice S = new Rservice();
        readonly string _file = Path.Combine(Path.GetTempPath(), "cstests-" + Guid.NewGuid().ToString("N") + ".db");

        protected DbTest()
        {
            Startup.connstr = "Data Source=" + _file;
            Startup._fsql = null;
            S.loadCfg(true);
        }

        public void Dispose()
        {
            Startup._fsql = null;
            // Pooled SQLite connections keep the file open, so the pools are cleared before the
            // delete.
            Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools();
            File.Delete(_file);
        }

        protected ResProducts Product(int id, string code, string name, decimal price, int? category = null, decimal? price2 = null)
        {
            var p = new ResProducts { ProductID = id, UserCode = code, ProductName = name, UnitPrice = price, UnitPrice2 = price2, CategoryID = category };
            S.AddProduct(p);
            return p;
        }

        /// <summary>
        /// The line is written directly to ResOrderDetails and takes its code, name and price from
        /// the product. PrnQty equals the quantity, and a null unit price is stored as 0.
        /// </summary>
        protected void Line(int orderID, ResProducts p, decimal quantity, float? discount = null, string action = "")
        {
            Startup.fsql.Insert(new ResOrderDetails
            {
                OrderID = orderID, ProductID = p.ProductID, UserCode = p.UserCode, ProductName = p.ProductName,
                UnitPrice = p.UnitPrice ?? 0, Quantity = quantity, PrnQty = quantity, Discount = discount, Action = action
            }).ExecuteAffrows();
        }
    }
}
