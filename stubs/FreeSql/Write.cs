// Stand-in for FreeSql's IInsert, IUpdate and IDelete: AuditValue is raised for each column written, and the
// statements are handed on to linq2db (Insert, IUpdatable.Set/Update, Delete).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using System.Threading.Tasks;
using LinqToDB;
using LinqToDB.Data;
using LinqToDB.Linq;

namespace FreeSql
{
    class InsertImpl<T1> : IInsert<T1> where T1 : class
    {
        readonly DbContext _ctx;
        readonly List<T1> _rows = new List<T1>();
        bool? _inline;

        public InsertImpl(DbContext ctx) { _ctx = ctx; }

        public IInsert<T1> AppendData(T1 source) { if (source != null) _rows.Add(source); return this; }
        public IInsert<T1> AppendData(IEnumerable<T1> source) { if (source != null) _rows.AddRange(source); return this; }
        public IInsert<T1> NoneParameter(bool isNotCommandParameter = true) { _inline = isNotCommandParameter; return this; }

        public int ExecuteAffrows()
        {
            if (_rows.Count == 0) return 0;
            using (var db = _ctx.Open())
            {
                if (_inline.HasValue) db.InlineParameters = _inline.Value;
                using (var tr = db.BeginTransaction())
                {
                    int n = 0;
                    foreach (var row in _rows)
                    {
                        Audit.Raise(_ctx, row, null);
                        n += db.Insert(row);
                    }
                    tr.Commit();
                    return n;
                }
            }
        }

        /// <summary>Inserts the rows and returns the identity given to the last one.</summary>
        public long ExecuteIdentity()
        {
            long id = 0;
            using (var db = _ctx.Open())
            {
                if (_inline.HasValue) db.InlineParameters = _inline.Value;
                foreach (var row in _rows)
                {
                    Audit.Raise(_ctx, row, null);
                    id = db.InsertWithInt64Identity(row);
                }
            }
            return id;
        }

        public Task<long> ExecuteIdentityAsync() => Task.Run(() => ExecuteIdentity());
    }

    static class Audit
    {
        /// <summary>AuditValue for each column of the row (or only those named); a changed Value is written back.</summary>
        internal static void Raise(DbContext ctx, object row, ICollection<string> only)
        {
            if (!ctx.AopEvents.HasAuditValue) return;
            var map = ctx.MappingSchema != null ? ctx.Mapping : null;
            foreach (var c in map.Get(row.GetType()).Columns)
            {
                if (only != null && !only.Contains(c.Property.Name)) continue;
                var old = c.Property.GetValue(row);
                var e = new Aop.AuditValueEventArgs(c.Info, c.Property, old);
                ctx.AopEvents.RaiseAuditValue(ctx, e);
                if (!Equals(e.Value, old)) c.Property.SetValue(row, ConvertTo(e.Value, c.Property.PropertyType));
            }
        }

        static object ConvertTo(object v, Type t)
        {
            if (v == null || t.IsInstanceOfType(v)) return v;
            var u = Nullable.GetUnderlyingType(t) ?? t;
            if (u == typeof(Guid)) return Guid.Parse(v.ToString());
            if (u == typeof(string)) return v.ToString();
            return Convert.ChangeType(v, u);
        }
    }

    class UpdateImpl<T1> : IUpdate<T1> where T1 : class
    {
        readonly DbContext _ctx;
        readonly List<T1> _sources = new List<T1>();
        readonly List<Expression<Func<T1, bool>>> _where = new List<Expression<Func<T1, bool>>>();
        readonly List<(LambdaExpression column, LambdaExpression value)> _set = new List<(LambdaExpression, LambdaExpression)>();
        HashSet<string> _only, _ignore;

        public UpdateImpl(DbContext ctx) { _ctx = ctx; }

        public IUpdate<T1> SetSource(T1 source) { if (source != null) _sources.Add(source); return this; }
        public IUpdate<T1> UpdateColumns<TMember>(Expression<Func<T1, TMember>> columns) { _only = Names(columns); return this; }
        public IUpdate<T1> IgnoreColumns<TMember>(Expression<Func<T1, TMember>> columns) { _ignore = Names(columns); return this; }

        public IUpdate<T1> Set<TMember>(Expression<Func<T1, TMember>> column, TMember value)
        {
            _set.Add((column, Expression.Lambda(Expression.Constant(value, typeof(TMember)), column.Parameters)));
            return this;
        }

        /// <summary>Set(a => a.Column == expression): the column takes the expression, which may read the row.</summary>
        public IUpdate<T1> Set<TMember>(Expression<Func<T1, TMember>> exp)
        {
            var eq = exp.Body as BinaryExpression;
            // Only the equality form is accepted here, and any other body throws. FreeSql's own
            // Set(exp) also takes an expression on the column, such as Set(a => a.Clicks + 1), and
            // a member initializer such as Set(a => new T { ... }).
            if (eq == null || eq.NodeType != ExpressionType.Equal) throw new NotSupportedException("FreeSql stand-in: Set(a => a.Column == value) expected.");
            var left = Strip(eq.Left) as MemberExpression;
            var type = left.Type;
            var right = Strip(eq.Right);
            if (right.Type != type) right = Expression.Convert(right, type);
            _set.Add((Expression.Lambda(left, exp.Parameters), Expression.Lambda(right, exp.Parameters)));
            return this;
        }

        public IUpdate<T1> Where(Expression<Func<T1, bool>> exp) { _where.Add(exp); return this; }

        static Expression Strip(Expression e)
        {
            while (e.NodeType == ExpressionType.Convert) e = ((UnaryExpression)e).Operand;
            return e;
        }

        static HashSet<string> Names(LambdaExpression columns)
        {
            var body = Strip(columns.Body);
            if (body is NewExpression n) return new HashSet<string>(n.Arguments.Select(x => ((MemberExpression)Strip(x)).Member.Name));
            return new HashSet<string> { ((MemberExpression)body).Member.Name };
        }

        public int ExecuteAffrows()
        {
            using (var db = _ctx.Open())
            {
                if (_sources.Count == 0)
                    return _where.Count == 0 || _set.Count == 0 ? 0 : Run(Filter(db.GetTable<T1>(), _where), _set);
                int n = 0;
                var entity = _ctx.Mapping.Get(typeof(T1));
                var keys = entity.Columns.Where(c => c.IsPrimary).ToList();
                if (keys.Count == 0) throw new InvalidOperationException($"FreeSql stand-in: {typeof(T1).Name} has no primary key for SetSource.");
                foreach (var src in _sources)
                {
                    var cols = entity.Columns.Where(c => !c.IsPrimary && c.Attribute.CanUpdate && (_only == null || _only.Contains(c.Property.Name)) && (_ignore == null || !_ignore.Contains(c.Property.Name))).ToList();
                    Audit.Raise(_ctx, src, cols.Select(c => c.Property.Name).ToList());
                    var a = Expression.Parameter(typeof(T1), "a");
                    var sets = cols.Select(c => ((LambdaExpression)Expression.Lambda(Expression.Property(a, c.Property), a),
                        (LambdaExpression)Expression.Lambda(Expression.Constant(c.Property.GetValue(src), c.Property.PropertyType), a))).ToList();
                    sets.AddRange(_set);
                    var where = new List<Expression<Func<T1, bool>>>(_where);
                    foreach (var k in keys)
                        where.Add(Expression.Lambda<Func<T1, bool>>(Expression.Equal(Expression.Property(a, k.Property), Expression.Constant(k.Property.GetValue(src), k.Property.PropertyType)), a));
                    if (sets.Count > 0) n += Run(Filter(db.GetTable<T1>(), where), sets);
                }
                return n;
            }
        }

        static IQueryable<T1> Filter(IQueryable<T1> q, List<Expression<Func<T1, bool>>> where)
        {
            foreach (var w in where) q = q.Where(w);
            return q;
        }

        static int Run(IQueryable<T1> q, List<(LambdaExpression column, LambdaExpression value)> sets)
        {
            var u = q.AsUpdatable();
            foreach (var (column, value) in sets)
                u = (IUpdatable<T1>)typeof(UpdateImpl<T1>).GetMethod(nameof(SetOne), BindingFlags.NonPublic | BindingFlags.Static)
                    .MakeGenericMethod(column.ReturnType).Invoke(null, new object[] { u, column, value });
            return u.Update();
        }

        static IUpdatable<T1> SetOne<TV>(IUpdatable<T1> u, Expression<Func<T1, TV>> column, Expression<Func<T1, TV>> value) => u.Set(column, value);

        public Task<int> ExecuteAffrowsAsync() => Task.Run(() => ExecuteAffrows());
    }

    class DeleteImpl<T1> : IDelete<T1> where T1 : class
    {
        readonly DbContext _ctx;
        readonly List<Expression<Func<T1, bool>>> _where = new List<Expression<Func<T1, bool>>>();

        public DeleteImpl(DbContext ctx) { _ctx = ctx; }

        public IDelete<T1> Where(Expression<Func<T1, bool>> exp) { _where.Add(exp); return this; }

        /// <summary>Without a Where nothing is deleted (Where(a => true) deletes all rows).</summary>
        public int ExecuteAffrows()
        {
            if (_where.Count == 0) return 0;
            using (var db = _ctx.Open())
            {
                IQueryable<T1> q = db.GetTable<T1>();
                foreach (var w in _where) q = q.Where(w);
                return q.Delete();
            }
        }
    }
}
