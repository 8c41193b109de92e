using FreeSql.DataAnnotations;

namespace BohaoRes
{
    /// <summary>A product in the database of the other POS that products are imported from.</summary>
    [Table(Name = "products", DisableSyncStructure = true)]
    public class ProductsBohaoRes
    {
        [Column(IsPrimary = true)]
        public int ID { get; set; }
        public int? CategoryID { get; set; }
        public string ProductName2 { get; set; }

        [Navigate(nameof(CategoryID))]
        public CategoriesBohaoRes Categories { get; set; }
    }

    /// <summary>A category in that database; NombreES is its Spanish name.</summary>
    [Table(Name = "categories", DisableSyncStructure = true)]
    public class CategoriesBohaoRes
    {
        [Column(IsPrimary = true)]
        public int ID { get; set; }
        public string NombreES { get; set; }
    }
}
