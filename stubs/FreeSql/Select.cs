// Stand-in for FreeSql's ISelect and ISelectGrouping: the chain is kept and, when read, built into a linq2db
// IQueryable on a new connection (FreeSql's repeated OrderBy calls become OrderBy then ThenBy).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using LinqToDB;
using LinqToDB.Data;

namespace FreeSql
{
    class SelectImpl<T1> : ISelect<T1> where T1 : class
    {
        readonly DbContext _ctx;
        readonly Func<DataConnection, IQueryable<T1>> _from;
        string _withSql;
        object _withParms;
        readonly List<Expression<Func<T1, bool>>> _where = new List<Expression<Func<T1, bool>>>();
        readonly List<string> _rawWhere = new List<string>();
        readonly Dictionary<string, object> _parms = new Dictionary<string, object>();
        readonly List<(LambdaExpression key, bool desc)> _order = new List<(LambdaExpression, bool)>();
        readonly List<LambdaExpression> _include = new List<LambdaExpression>();
        int? _take;

        public SelectImpl(DbContext ctx, Func<DataConnection, IQueryable<T1>> from = null) { _ctx = ctx; _from = from; }

        public ISelect<T1> Where(Expression<Func<T1, bool>> exp) { _where.Add(exp); return this; }
        public ISelect<T1> WhereIf(bool condition, Expression<Func<T1, bool>> exp) => condition ? Where(exp) : this;
        public ISelect<T1> WhereIf(bool condition, string sql, object parms = null)
        {
            if (condition && !string.IsNullOrWhiteSpace(sql)) _rawWhere.Add(TSqlTranslator.Translate(sql, parms, _parms));
            return this;
        }
        public ISelect<T1> OrderBy<TMember>(Expression<Func<T1, TMember>> column) { _order.Add((column, false)); return this; }
        public ISelect<T1> OrderByDescending<TMember>(Expression<Func<T1, TMember>> column) { _order.Add((column, true)); return this; }
        public ISelect<T1> OrderByIf<TMember>(bool condition, Expression<Func<T1, TMember>> column, bool descending = false)
        {
            if (condition) _order.Add((column, descending));
            return this;
        }
        public ISelect<T1> Include<TNavigate>(Expression<Func<T1, TNavigate>> navigateSelector) where TNavigate : class { _include.Add(navigateSelector); return this; }
        public ISelect<T1> IncludeByPropertyNameIf(bool condition, string property)
        {
            if (!condition) return this;
            var a = Expression.Parameter(typeof(T1), "a");
            Expression body = a;
            foreach (var name in property.Split('.')) body = Expression.Property(body, name);
            _include.Add(Expression.Lambda(body, a));
            return this;
        }
        /// <summary>A right join from the rows to a navigation's table keeps only rows that find their match.</summary>
        public ISelect<T1> RightJoin(Expression<Func<T1, bool>> exp) => Where(exp);
        public ISelect<T1> WithSql(string sql, object parms = null) { _withSql = sql; _withParms = parms; return this; }
        public ISelect<T1> Take(int limit) { _take = limit; return this; }
        public ISelect<T1> Limit(int limit) => Take(limit);

        public ISelect<TReturn> Select<TReturn>(Expression<Func<T1, TReturn>> select) where TReturn : class =>
            new SelectImpl<TReturn>(_ctx, db => Query(db).Select(Projection.Complete(select, _ctx)));

        public ISelectGrouping<TKey, T1> GroupBy<TKey>(Expression<Func<T1, TKey>> exp) => new GroupingImpl<TKey, T1>(_ctx, db => Query(db, false), exp);

        IQueryable<T1> Source(DataConnection db)
        {
            if (_from != null) return _from(db);
            if (_withSql == null && _rawWhere.Count == 0) return db.GetTable<T1>();
            var table = db.MappingSchema.GetEntityDescriptor(typeof(T1)).Name.Name;
            var from = _withSql == null ? $"[{table}]" : "(" + TSqlTranslator.Translate(_withSql, _withParms, _parms).Replace("{", "{{").Replace("}", "}}") + ")";
            var sql = $"SELECT * FROM {from} AS [a]";
            if (_rawWhere.Count > 0) sql += " WHERE " + string.Join(" AND ", _rawWhere.Select(w => "(" + w.Replace("{", "{{").Replace("}", "}}") + ")"));
            // Each @name the query's values hold becomes linq2db's {n} placeholder of that value's parameter.
            var names = _parms.Keys.ToList();
            sql = System.Text.RegularExpressions.Regex.Replace(sql, @"@(\w+)", m => names.Contains(m.Groups[1].Value) ? "{" + names.IndexOf(m.Groups[1].Value) + "}" : m.Value);
            return db.FromSql<T1>(sql, names.Select(n => (object)new DataParameter(n, _parms[n])).ToArray());
        }

        internal IQueryable<T1> Query(DataConnection db, bool ordered = true)
        {
            var q = Source(db);
            foreach (var inc in _include)
                q = (IQueryable<T1>)typeof(SelectImpl<T1>).GetMethod(nameof(LoadWith), BindingFlags.NonPublic | BindingFlags.Static)
                    .MakeGenericMethod(inc.ReturnType).Invoke(null, new object[] { q, inc });
            foreach (var w in _where) q = q.Where(w);
            if (ordered) q = Ordering.Order(q, _order);
            if (_take.HasValue) q = q.Take(_take.Value);
            return q;
        }

        static IQueryable<T1> LoadWith<TP>(IQueryable<T1> q, Expression<Func<T1, TP>> nav) where TP : class => q.LoadWith(nav);

        TR Run<TR>(Func<DataConnection, TR> f)
        {
            using (var db = _ctx.Open()) return f(db);
        }

        public long Count() => Run(db => Query(db, false).LongCount());

        public TMember Max<TMember>(Expression<Func<T1, TMember>> column) => Aggregate<TMember, TMember>("Max", column);

        public decimal Sum<TMember>(Expression<Func<T1, TMember>> column) => Aggregate<TMember, decimal>("Sum", column);

        /// <summary>Max or Sum over the rows; no rows (SQL NULL) gives the type's default.</summary>
        TR Aggregate<TMember, TR>(string name, Expression<Func<T1, TMember>> column)
        {
            var t = typeof(TR);
            var nt = t.IsValueType && Nullable.GetUnderlyingType(t) == null ? typeof(Nullable<>).MakeGenericType(t) : t;
            var lambda = Expression.Lambda(Expression.Convert(column.Body, nt), column.Parameters);
            return Run(db =>
            {
                var q = Query(db, false);
                var projected = q.Provider.CreateQuery(Expression.Call(typeof(Queryable), "Select", new[] { typeof(T1), nt }, q.Expression, Expression.Quote(lambda)));
                var call = name == "Sum"
                    ? Expression.Call(typeof(Queryable), "Sum", null, projected.Expression)
                    : Expression.Call(typeof(Queryable), name, new[] { nt }, projected.Expression);
                var v = projected.Provider.Execute(call);
                return v == null ? default(TR) : (TR)Convert.ChangeType(v, Nullable.GetUnderlyingType(t) ?? t);
            });
        }

        public T1 First() => Run(db => Query(db).Take(1).ToList().FirstOrDefault());
        public TMember First<TMember>(Expression<Func<T1, TMember>> select) => Run(db => Query(db).Select(select).Take(1).ToList().FirstOrDefault());
        public T1 ToOne() => First();
        public List<T1> ToList() => Run(db => Query(db).ToList());
        public List<TReturn> ToList<TReturn>(Expression<Func<T1, TReturn>> select) => Run(db => Query(db).Select(Projection.Complete(select, _ctx)).ToList());
        public List<TDto> ToList<TDto>() => Run(db => Query(db).Select(Projection.ByName<T1, TDto>(_ctx)).ToList());
    }

    static class Ordering
    {
        internal static IQueryable<T> Order<T>(IQueryable<T> q, List<(LambdaExpression key, bool desc)> order)
        {
            for (int i = 0; i < order.Count; i++)
            {
                var name = (i == 0 ? "OrderBy" : "ThenBy") + (order[i].desc ? "Descending" : "");
                q = q.Provider.CreateQuery<T>(Expression.Call(typeof(Queryable), name, new[] { typeof(T), order[i].key.ReturnType }, q.Expression, Expression.Quote(order[i].key)));
            }
            return q;
        }
    }

    class GroupingImpl<TKey, TValue> : ISelectGrouping<TKey, TValue>
    {
        readonly DbContext _ctx;
        readonly Func<DataConnection, IQueryable<TValue>> _source;
        readonly Expression<Func<TValue, TKey>> _key;
        readonly List<LambdaExpression> _having = new List<LambdaExpression>();
        readonly List<(LambdaExpression key, bool desc)> _order = new List<(LambdaExpression, bool)>();
        int? _take;

        public GroupingImpl(DbContext ctx, Func<DataConnection, IQueryable<TValue>> source, Expression<Func<TValue, TKey>> key) { _ctx = ctx; _source = source; _key = key; }

        public ISelectGrouping<TKey, TValue> Having(Expression<Func<ISelectGroupingAggregate<TKey, TValue>, bool>> exp) { _having.Add(ToGrouping(exp)); return this; }
        public ISelectGrouping<TKey, TValue> OrderByIf<TMember>(bool condition, Expression<Func<ISelectGroupingAggregate<TKey, TValue>, TMember>> column, bool descending = false)
        {
            if (condition) _order.Add((ToGrouping(column), descending));
            return this;
        }
        public ISelectGrouping<TKey, TValue> LimitIf(bool condition, Func<int> limit)
        {
            if (condition) _take = limit();
            return this;
        }

        public List<TReturn> ToList<TReturn>(Expression<Func<ISelectGroupingAggregate<TKey, TValue>, TReturn>> select)
        {
            using (var db = _ctx.Open())
            {
                var g = _source(db).GroupBy(_key);
                foreach (var h in _having) g = g.Where((Expression<Func<IGrouping<TKey, TValue>, bool>>)h);
                g = Ordering.Order(g, _order);
                if (_take.HasValue) g = g.Take(_take.Value);
                return g.Select((Expression<Func<IGrouping<TKey, TValue>, TReturn>>)ToGrouping(select)).ToList();
            }
        }

        /// <summary>a.Key and a.Count() on the group aggregate become g.Key and g.LongCount() on the IGrouping.</summary>
        static LambdaExpression ToGrouping(LambdaExpression exp)
        {
            var g = Expression.Parameter(typeof(IGrouping<TKey, TValue>), "g");
            var body = new GroupRewriter(exp.Parameters[0], g).Visit(exp.Body);
            return Expression.Lambda(typeof(Func<,>).MakeGenericType(g.Type, exp.ReturnType), body, g);
        }

        class GroupRewriter : ExpressionVisitor
        {
            readonly ParameterExpression _from, _to;
            public GroupRewriter(ParameterExpression from, ParameterExpression to) { _from = from; _to = to; }
            protected override Expression VisitMember(MemberExpression node)
            {
                if (node.Expression == _from && node.Member.Name == "Key") return Expression.Property(_to, "Key");
                return base.VisitMember(node);
            }
            protected override Expression VisitMethodCall(MethodCallExpression node)
            {
                if (node.Object == _from && node.Method.Name == "Count")
                    return Expression.Call(typeof(Enumerable), "LongCount", new[] { typeof(TValue) }, _to);
                return base.VisitMethodCall(node);
            }
            /// <summary>
            /// Any other use of the group parameter throws here, whereas FreeSql's group aggregate
            /// also offers members such as Value, Sum, Avg, Max and Min.
            /// </summary>
            protected override Expression VisitParameter(ParameterExpression node) =>
                node == _from ? throw new NotSupportedException("FreeSql stand-in: only Key and Count() are read from a group.") : node;
        }
    }

    /// <summary>Projections: FreeSql fills the DTO members an initializer leaves out from same-named columns.</summary>
    static class Projection
    {
        internal static Expression<Func<T1, TR>> Complete<T1, TR>(Expression<Func<T1, TR>> select, DbContext ctx)
        {
            if (!(select.Body is MemberInitExpression init) || typeof(TR).IsValueType) return select;
            var a = select.Parameters[0];
            var bound = new HashSet<string>(init.Bindings.Select(b => b.Member.Name));
            var extra = MatchByName(typeof(T1), typeof(TR), a, ctx).Where(b => !bound.Contains(b.Member.Name));
            return Expression.Lambda<Func<T1, TR>>(Expression.MemberInit(init.NewExpression, init.Bindings.Concat(extra)), a);
        }

        internal static Expression<Func<T1, TDto>> ByName<T1, TDto>(DbContext ctx)
        {
            var a = Expression.Parameter(typeof(T1), "a");
            return Expression.Lambda<Func<T1, TDto>>(Expression.MemberInit(Expression.New(typeof(TDto)), MatchByName(typeof(T1), typeof(TDto), a, ctx)), a);
        }

        /// <summary>Each settable DTO property takes the source's same-named column, else one of a navigation's (ctx given).</summary>
        static IEnumerable<MemberBinding> MatchByName(Type source, Type dto, ParameterExpression a, DbContext ctx)
        {
            var entity = ctx?.Mapping?.Get(source);
            foreach (var p in dto.GetProperties(BindingFlags.Public | BindingFlags.Instance).Where(p => p.CanWrite && p.GetIndexParameters().Length == 0))
            {
                Expression value = null;
                var sp = source.GetProperty(p.Name);
                if (sp != null && Assignable(sp.PropertyType, p.PropertyType) && (entity == null || entity.Columns.Any(c => c.Property.Name == sp.Name)))
                    value = Expression.Property(a, sp);
                else if (entity != null)
                    foreach (var nav in source.GetProperties().Where(x => entity.Members.TryGetValue(x.Name, out var m) && m.Any(y => y is LinqToDB.Mapping.AssociationAttribute)))
                    {
                        var np = nav.PropertyType.GetProperty(p.Name);
                        if (np == null || !Assignable(np.PropertyType, p.PropertyType)) continue;
                        value = Expression.Property(Expression.Property(a, nav), np);
                        break;
                    }
                if (value == null) continue;
                yield return Expression.Bind(p, value.Type == p.PropertyType ? value : Expression.Convert(value, p.PropertyType));
            }
        }

        static bool Assignable(Type from, Type to) =>
            to.IsAssignableFrom(from) || (Nullable.GetUnderlyingType(to) ?? to) == (Nullable.GetUnderlyingType(from) ?? from);
    }
}
