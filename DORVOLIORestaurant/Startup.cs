/*
 * Holds the process-wide FreeSql instance for SQL Server. On first access the fsql getter fills
 * connstr with a built-in connection string if none was set. It then builds the instance through
 * getfsql and runs Rservice.UpdateDB. getfsql adds pool settings, a command timeout and hooks that
 * fill Guid values and set how enum and byte[] columns map.
 */
using DORVOLIO.Models.Restaurant;
using System;
using System.Data.Common;
using System.Diagnostics;
using System.Threading;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using Newtonsoft.Json.Serialization;
using FreeSql.Internal.Model;
using DORVOLIO.Models.Configs;

namespace DORVOLIO.Restaurant
{
    public class Startup
    {
        public static IFreeSql _fsql;

        public static IFreeSql fsql
        {
            get
            {
                // Only a null connstr is replaced. A value assigned earlier is used as it stands.
                if (connstr == null)
                {
                    GlobalValues gv = GlobalValues.Create("fsql");
                    var gsettings = GlobalSettings.Create(null, "fsql");
                    gv.ConnectionString = $"Data Source=db.example\\sqlexpress,1200;Initial Catalog=res_data;Persist Security Info=True;MultipleActiveResultSets=true;User ID=sa;Password={Rservice.PP2011};Connect Timeout=30";
                    connstr = gv.ConnectionString;
                }
                // The first access builds one shared instance and runs the database upgrade on it
                // (also when connstr was set before); later calls reuse _fsql.
                if (_fsql == null)
                {
                    _fsql = getfsql(connstr);
                    new Rservice().UpdateDB();
                }
                return _fsql;
            }
        }

        public static string connstr { get; set; }

        public static IFreeSql getfsql(string connstr)
        {
            // Sets a 15-second connection lifetime and keeps at least one pooled connection open.
            connstr += ";connection lifetime=15;min pool size=1;";
            IFreeSql freeSql = new FreeSql.FreeSqlBuilder()
                .UseConnectionString(FreeSql.DataType.SqlServer, connstr, typeof(FreeSql.SqlServer.SqlServerProvider<>))
                .UseMonitorCommand(cmd => Debug.WriteLine("SQL=>" + Environment.NewLine + cmd.CommandText))
                .UseNoneCommandParameter(true).Build();

            freeSql.UseJsonMap(); //JSON字段字符串 自动识别 POCO 类型

            // Each command gets a timeout of 300 seconds just before it executes.
            freeSql.Aop.CommandBefore+= (_, e) => e.Command.CommandTimeout = 300;
            freeSql.Aop.AuditValue += AuditValue;
            freeSql.Aop.ConfigEntity += ConfigEntity;
            freeSql.Aop.ConfigEntityProperty += ConfigEntityProperty;
            return freeSql;
        }

        static void AuditValue(object sender, FreeSql.Aop.AuditValueEventArgs e)
        {
            // A Guid property stored in a string column that still holds Guid.Empty gets a new
            // value from FreeUtil.NewMongodbId before it is written.
            if (e.Column.CsType == typeof(Guid) && e.Column.Attribute.MapType == typeof(string) && e.Value?.ToString() == Guid.Empty.ToString())
            {
                e.Value = FreeUtil.NewMongodbId();
            }
        }

        static void ConfigEntity(object sender, FreeSql.Aop.ConfigEntityEventArgs e)
        {
        }

        static void ConfigEntityProperty(object sender, FreeSql.Aop.ConfigEntityPropertyEventArgs e)
        {
            // Enum properties are stored as integer columns.
            if (e.Property.PropertyType.IsEnum)
                e.ModifyResult.MapType = typeof(int); //映射到数据库 int整型
            else if (e.Property.PropertyType == typeof(byte[]))
            {
                // byte[] columns get a type for each provider: image, longblob or bytea. Other
                // providers keep FreeSql's default type.
                switch ((sender as IFreeSql).Ado.DataType)
                {
                    case FreeSql.DataType.SqlServer: e.ModifyResult.DbType = "image"; break;
                    case FreeSql.DataType.MySql: e.ModifyResult.DbType = "longblob"; break;
                    case FreeSql.DataType.PostgreSQL: e.ModifyResult.DbType = "bytea"; break;
                }
            }
        }

        public static Rservice.ReportOptions Options { get; set; } = new Rservice.ReportOptions();
    }
}
