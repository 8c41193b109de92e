// Stand-in for FreeSql's IFreeSql instance. Each call opens a pooled connection to this machine's SQLite database
// (Microsoft.Data.Sqlite on the system's libsqlite3), or for DataType.MySql to the MySQL server (MySqlConnector),
// and hands LINQ expressions on to linq2db.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data.Common;
using System.Linq.Expressions;
using System.Reflection;
using LinqToDB;
using LinqToDB.Data;
using LinqToDB.DataProvider.MySql;
using LinqToDB.DataProvider.SQLite;
using LinqToDB.Interceptors;
using LinqToDB.Mapping;
using Microsoft.Data.Sqlite;
using MySqlConnector;

namespace FreeSql
{
    public partial class DbContext : IFreeSql
    {
        internal bool JsonMap;
        internal readonly bool NoneParameter;
        internal readonly AopImpl AopEvents = new AopImpl();
        readonly string _connectionString;
        readonly Action<DbCommand> _monitor;
        readonly DataType _dataType;
        MappingSchema _mappingSchema;
        internal DbMapping Mapping;

        static DbContext()
        {
            AsyncFix();
        }

        public DbContext(DataType dataType, string connectionString, Action<DbCommand> monitor, bool noneParameter)
        {
            _dataType = dataType;
            _monitor = monitor;
            NoneParameter = noneParameter;
            _connectionString = dataType == DataType.MySql ? connectionString : ToSqlite(dataType, connectionString);
            Ado = new AdoImpl(this);
        }

        /// <summary>
        /// The connection string written for SQL Server is read for the SQLite file it names (Data Source);
        /// the server-only settings (catalog, login, pool sizes, MARS) have no meaning for it and are dropped.
        /// </summary>
        static string ToSqlite(DataType dataType, string connectionString)
        {
            // Any other DataType throws in this stub. FreeSql serves further databases, such as
            // PostgreSQL or Oracle, through their provider packages.
            if (dataType != DataType.SqlServer && dataType != DataType.Sqlite)
                throw new NotSupportedException($"FreeSql stand-in: {dataType} has no database on this machine; the back end's database is SQLite.");
            var b = new DbConnectionStringBuilder { ConnectionString = connectionString ?? "" };
            var s = new SqliteConnectionStringBuilder();
            foreach (var key in new[] { "Data Source", "DataSource", "Filename" })
                if (b.TryGetValue(key, out var ds)) s.DataSource = ds.ToString();
            if (string.IsNullOrEmpty(s.DataSource))
                throw new ArgumentException("FreeSql stand-in: the connection string names no Data Source (a SQLite file).");
            // FreeSql with DataType.SqlServer connects to the named server. This stub throws
            // instead when the string has an Initial Catalog or a Data Source with a comma, as in
            // host,port.
            if (b.ContainsKey("Initial Catalog") || s.DataSource.Contains(","))
                throw new NotSupportedException($"FreeSql stand-in: '{s.DataSource}' is a SQL Server; point the connection string at a SQLite file (Data Source=path).");
            foreach (var key in new[] { "Mode", "Cache", "Foreign Keys" })
                if (b.TryGetValue(key, out var v)) s[key] = v;
            // SQL Server's Connect Timeout limits only the opening of a connection.
            // Microsoft.Data.Sqlite's DefaultTimeout is the default command timeout, so here the
            // value bounds each command instead.
            if (b.TryGetValue("Connect Timeout", out var t)) s.DefaultTimeout = Convert.ToInt32(t);
            s.Pooling = true;
            return s.ConnectionString;
        }

        internal MappingSchema MappingSchema
        {
            get
            {
                lock (this)
                if (_mappingSchema == null)
                {
                    Mapping = new DbMapping(this);
                    var ms = new MappingSchema("FreeSqlStandIn" + GetHashCode());
                    ms.AddMetadataReader(Mapping);
                    _mappingSchema = ms;
                }
                return _mappingSchema;
            }
        }

        /// <summary>A new open connection: MySQL's, or SQLite's with the T-SQL helpers (GETDATE, DATALENGTH, TSQL_CONVERT) registered.</summary>
        internal DbConnection OpenConnection()
        {
            if (_dataType == DataType.MySql)
            {
                var m = new MySqlConnection(_connectionString);
                m.Open();
                return m;
            }
            var c = new SqliteConnection(_connectionString);
            c.Open();
            TSqlTranslator.Register(c);
            return c;
        }

        internal DataConnection Open()
        {
            var ms = MappingSchema;
            var provider = _dataType == DataType.MySql ? MySqlTools.GetDataProvider(MySqlVersion.AutoDetect, MySqlProvider.MySqlConnector, _connectionString)
                : SQLiteTools.GetDataProvider(SQLiteProvider.Microsoft);
            // SQL Server's (and MySQL's) = and <> never hold for NULL; FreeSql writes IS NULL only for a null value.
            var options = new DataOptions().UseConnection(provider, OpenConnection(), true).UseMappingSchema(ms)
                .UseCompareNulls(CompareNulls.LikeSqlExceptParameters).UseInterceptor(new CommandHook(this));
            return new DataConnection(options) { InlineParameters = NoneParameter };
        }

        /// <summary>Raises CommandBefore and the command monitor.</summary>
        internal void BeforeCommand(DbCommand cmd)
        {
            _monitor?.Invoke(cmd);
            AopEvents.RaiseCommandBefore(this, cmd);
        }

        class CommandHook : CommandInterceptor
        {
            readonly DbContext _ctx;
            public CommandHook(DbContext ctx) { _ctx = ctx; }
            public override DbCommand CommandInitialized(CommandEventData eventData, DbCommand command)
            {
                _ctx.BeforeCommand(command);
                return command;
            }
        }

        public ISelect<T1> Select<T1>() where T1 : class => new SelectImpl<T1>(this);
        public IInsert<T1> Insert<T1>() where T1 : class => new InsertImpl<T1>(this);
        public IInsert<T1> Insert<T1>(T1 source) where T1 : class => new InsertImpl<T1>(this).AppendData(source);
        public IInsert<T1> Insert<T1>(IEnumerable<T1> source) where T1 : class => new InsertImpl<T1>(this).AppendData(source);
        public IUpdate<T1> Update<T1>() where T1 : class => new UpdateImpl<T1>(this);
        public IDelete<T1> Delete<T1>() where T1 : class => new DeleteImpl<T1>(this);
        public IAdo Ado { get; }
        public IAop Aop => AopEvents;
        public DataType DataType => _dataType;
        /// <summary>
        /// Dispose does nothing in this stub, whereas FreeSql's Dispose releases its connection
        /// pools.
        /// </summary>
        public void Dispose() { }

        /// <summary>
        /// linq2db looks for async members on the connection by reflection; under Mono the base DbConnection has
        /// ValueTask members from mscorlib while linq2db's ValueTask comes from System.Threading.Tasks.Extensions,
        /// and the two do not match. SQLite work is synchronous here, so the plain wrappers are registered first.
        /// </summary>
        static void AsyncFix()
        {
            try
            {
                var asm = typeof(DataConnection).Assembly;
                var factory = asm.GetType("LinqToDB.Internal.Async.AsyncFactory");
                var bf = BindingFlags.NonPublic | BindingFlags.Static;
                Register(factory.GetField("_connectionFactories", bf).GetValue(null), typeof(SqliteConnection), typeof(DbConnection),
                    asm.GetType("LinqToDB.Internal.Async.AsyncDbConnection"), asm.GetType("LinqToDB.Internal.Async.IAsyncDbConnection"));
                Register(factory.GetField("_transactionFactories", bf).GetValue(null), typeof(SqliteTransaction), typeof(DbTransaction),
                    asm.GetType("LinqToDB.Internal.Async.AsyncDbTransaction"), asm.GetType("LinqToDB.Internal.Async.IAsyncDbTransaction"));
            }
            catch (Exception) { }
        }

        static void Register(object dictionary, Type key, Type arg, Type wrapper, Type result)
        {
            var p = Expression.Parameter(arg);
            var ctor = wrapper.GetConstructors(BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance)[0];
            var f = Expression.Lambda(typeof(Func<,>).MakeGenericType(arg, result), Expression.New(ctor, p), p).Compile();
            dictionary.GetType().GetMethod("TryAdd").Invoke(dictionary, new object[] { key, f });
        }
    }

    class AopImpl : IAop
    {
        public event EventHandler<Aop.CommandBeforeEventArgs> CommandBefore;
        public event EventHandler<Aop.AuditValueEventArgs> AuditValue;
        public event EventHandler<Aop.ConfigEntityEventArgs> ConfigEntity;
        public event EventHandler<Aop.ConfigEntityPropertyEventArgs> ConfigEntityProperty;

        internal void RaiseCommandBefore(object sender, DbCommand cmd) => CommandBefore?.Invoke(sender, new Aop.CommandBeforeEventArgs(cmd));
        internal void RaiseConfigEntity(object sender, Aop.ConfigEntityEventArgs e) => ConfigEntity?.Invoke(sender, e);
        internal void RaiseConfigEntityProperty(object sender, Aop.ConfigEntityPropertyEventArgs e) => ConfigEntityProperty?.Invoke(sender, e);
        internal bool HasAuditValue => AuditValue != null;
        internal void RaiseAuditValue(object sender, Aop.AuditValueEventArgs e) => AuditValue?.Invoke(sender, e);
    }
}
