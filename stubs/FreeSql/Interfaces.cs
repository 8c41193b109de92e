// Stand-in for FreeSql's query interfaces (IFreeSql, ISelect, ISelectGrouping, IInsert, IUpdate, IDelete, IAdo):
// only the members the back end calls. The classes in Select.cs, Write.cs and Ado.cs do the work.
using System;
using System.Collections.Generic;
using System.Linq.Expressions;
using System.Threading.Tasks;
using FreeSql;

public interface IFreeSql : IDisposable
{
    ISelect<T1> Select<T1>() where T1 : class;
    IInsert<T1> Insert<T1>() where T1 : class;
    IInsert<T1> Insert<T1>(T1 source) where T1 : class;
    IInsert<T1> Insert<T1>(IEnumerable<T1> source) where T1 : class;
    IUpdate<T1> Update<T1>() where T1 : class;
    IDelete<T1> Delete<T1>() where T1 : class;
    IAdo Ado { get; }
    IAop Aop { get; }
}

namespace FreeSql
{
    public enum DataType { MySql, SqlServer, PostgreSQL, Oracle, Sqlite }

    public interface ISelect<T1>
    {
        ISelect<T1> Where(Expression<Func<T1, bool>> exp);
        ISelect<T1> WhereIf(bool condition, Expression<Func<T1, bool>> exp);
        /// <summary>A raw WHERE fragment (T-SQL), added when condition is true.</summary>
        ISelect<T1> WhereIf(bool condition, string sql, object parms = null);
        ISelect<T1> OrderBy<TMember>(Expression<Func<T1, TMember>> column);
        ISelect<T1> OrderByDescending<TMember>(Expression<Func<T1, TMember>> column);
        ISelect<T1> OrderByIf<TMember>(bool condition, Expression<Func<T1, TMember>> column, bool descending = false);
        ISelect<T1> Include<TNavigate>(Expression<Func<T1, TNavigate>> navigateSelector) where TNavigate : class;
        ISelect<T1> IncludeByPropertyNameIf(bool condition, string property);
        /// <summary>Joins a navigation property's table on the condition.</summary>
        ISelect<T1> RightJoin(Expression<Func<T1, bool>> exp);
        /// <summary>Reads from the given SQL (T-SQL) instead of the table.</summary>
        ISelect<T1> WithSql(string sql, object parms = null);
        ISelect<T1> Take(int limit);
        ISelect<T1> Limit(int limit);
        ISelect<TReturn> Select<TReturn>(Expression<Func<T1, TReturn>> select) where TReturn : class;
        ISelectGrouping<TKey, T1> GroupBy<TKey>(Expression<Func<T1, TKey>> exp);
        long Count();
        TMember Max<TMember>(Expression<Func<T1, TMember>> column);
        decimal Sum<TMember>(Expression<Func<T1, TMember>> column);
        T1 First();
        TMember First<TMember>(Expression<Func<T1, TMember>> select);
        T1 ToOne();
        List<T1> ToList();
        List<TReturn> ToList<TReturn>(Expression<Func<T1, TReturn>> select);
        /// <summary>Rows mapped to TDto by property name (also from navigation properties).</summary>
        List<TDto> ToList<TDto>();
    }

    public interface ISelectGrouping<TKey, TValue>
    {
        ISelectGrouping<TKey, TValue> Having(Expression<Func<ISelectGroupingAggregate<TKey, TValue>, bool>> exp);
        ISelectGrouping<TKey, TValue> OrderByIf<TMember>(bool condition, Expression<Func<ISelectGroupingAggregate<TKey, TValue>, TMember>> column, bool descending = false);
        ISelectGrouping<TKey, TValue> LimitIf(bool condition, Func<int> limit);
        List<TReturn> ToList<TReturn>(Expression<Func<ISelectGroupingAggregate<TKey, TValue>, TReturn>> select);
    }

    /// <summary>One group inside GroupBy expressions: its Key and aggregates over it.</summary>
    public interface ISelectGroupingAggregate<TKey, TValue>
    {
        TKey Key { get; }
        long Count();
    }

    public interface IInsert<T1>
    {
        IInsert<T1> AppendData(T1 source);
        IInsert<T1> NoneParameter(bool isNotCommandParameter = true);
        int ExecuteAffrows();
        long ExecuteIdentity();
        Task<long> ExecuteIdentityAsync();
    }

    public interface IUpdate<T1>
    {
        /// <summary>Updates the row with this entity's key to its values.</summary>
        IUpdate<T1> SetSource(T1 source);
        IUpdate<T1> UpdateColumns<TMember>(Expression<Func<T1, TMember>> columns);
        IUpdate<T1> IgnoreColumns<TMember>(Expression<Func<T1, TMember>> columns);
        IUpdate<T1> Set<TMember>(Expression<Func<T1, TMember>> column, TMember value);
        /// <summary>Set(a => a.Column == expression).</summary>
        IUpdate<T1> Set<TMember>(Expression<Func<T1, TMember>> exp);
        IUpdate<T1> Where(Expression<Func<T1, bool>> exp);
        int ExecuteAffrows();
        Task<int> ExecuteAffrowsAsync();
    }

    public interface IDelete<T1>
    {
        IDelete<T1> Where(Expression<Func<T1, bool>> exp);
        int ExecuteAffrows();
    }

    public interface IAdo
    {
        DataType DataType { get; }
        /// <summary>Runs SQL written for the DataType's dialect; parms' properties are @parameters.</summary>
        int ExecuteNonQuery(string cmdText, object parms = null);
        object ExecuteScalar(string cmdText, object parms = null);
    }
}
