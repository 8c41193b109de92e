// Stand-in for the FreeSql.Provider.SqlServer package: the provider type named in UseConnectionString. SQL Server
// does not run here: the database is SQLite, and T-SQL given by the caller is carried over by TSqlTranslator.
namespace FreeSql.SqlServer
{
    public class SqlServerProvider<TMark>
    {
    }
}
