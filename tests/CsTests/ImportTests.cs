using System.Linq;
using System.Text;
using DORVOLIO.Restaurant.Service;
using MySqlConnector;
using Xunit;

namespace CsTests
{
    /// <summary>Product import from the other POS's MySQL database, on the tests' own MariaDB.</summary>
    public class ImportTests : IClassFixture<MariaDb>
    {
        [Fact]
        public void Products_of_the_other_pos_are_imported_with_their_chinese_names()
        {
            var gb2312 = Encoding.GetEncoding("gb2312");
            using (var c = new MySqlConnection(MariaDb.Server))
            using (var cmd = c.CreateCommand())
            {
                c.Open();
                // The other POS keeps its names as GB2312 bytes in latin1 columns; the byte[] values are stored as they are.
                cmd.CommandText = "CREATE DATABASE bohao CHARACTER SET latin1; USE bohao;"
                    + "CREATE TABLE categories (ID int PRIMARY KEY, NombreES varchar(50)); CREATE TABLE products (ID int PRIMARY KEY, CategoryID int, ProductName2 varchar(50));"
                    + "INSERT INTO categories VALUES (1, @c); INSERT INTO products VALUES (1, 1, @p), (2, 1, NULL)";
                cmd.Parameters.AddWithValue("@c", gb2312.GetBytes("主食"));
                cmd.Parameters.AddWithValue("@p", gb2312.GetBytes("米饭"));
                cmd.ExecuteNonQuery();
            }
            var rows = new ExternalDatasService().BohaoProdtctRes(MariaDb.Server + "Database=bohao", "Categories").ToList();
            Assert.Equal(new[] { ("主食", "", 0.10f), ("主食", "米饭", 0.10f) }, rows.Select(r => (r.CategoryName, r.ProductName2, r.Tax)).OrderBy(r => r.ProductName2));
        }
    }
}
