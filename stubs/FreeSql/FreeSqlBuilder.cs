// Stand-in for FreeSql's FreeSqlBuilder: connection string, provider, command monitor, inlined parameters.
// Build() gives a DbContext (DbContext.cs) working on this machine's SQLite database.
using System;
using System.Data.Common;

namespace FreeSql
{
    public class FreeSqlBuilder
    {
        DataType _dataType;
        string _connectionString;
        Type _providerType;
        Action<DbCommand> _monitor;
        bool _noneParameter;

        public FreeSqlBuilder UseConnectionString(DataType dataType, string connectionString, Type providerType = null)
        {
            _dataType = dataType;
            _connectionString = connectionString;
            _providerType = providerType;
            return this;
        }

        public FreeSqlBuilder UseMonitorCommand(Action<DbCommand> executing, Action<DbCommand, string> executed = null)
        {
            _monitor = executing;
            return this;
        }

        /// <summary>true: values are written into the SQL text instead of passed as parameters.</summary>
        public FreeSqlBuilder UseNoneCommandParameter(bool value)
        {
            _noneParameter = value;
            return this;
        }

        public IFreeSql Build() => new DbContext(_dataType, _connectionString, _monitor, _noneParameter);
    }
}
