// Stand-in for FreeSql's IFreeSql instance (work in progress).
using System;
using System.Collections.Generic;
using System.Data.Common;

namespace FreeSql
{
    public partial class DbContext : IFreeSql
    {
        internal bool JsonMap;
        public DbContext(DataType dataType, string connectionString, Action<DbCommand> monitor, bool noneParameter) { }
        public ISelect<T1> Select<T1>() where T1 : class => throw new NotImplementedException();
        public IInsert<T1> Insert<T1>() where T1 : class => throw new NotImplementedException();
        public IInsert<T1> Insert<T1>(T1 source) where T1 : class => throw new NotImplementedException();
        public IInsert<T1> Insert<T1>(IEnumerable<T1> source) where T1 : class => throw new NotImplementedException();
        public IUpdate<T1> Update<T1>() where T1 : class => throw new NotImplementedException();
        public IDelete<T1> Delete<T1>() where T1 : class => throw new NotImplementedException();
        public IAdo Ado => throw new NotImplementedException();
        public IAop Aop => throw new NotImplementedException();
        public void Dispose() { }
    }
}
