// Stand-in for FreeSql's entity mapping: reads the FreeSql attributes (Table, Column, Navigate, JsonMap) and the
// ConfigEntity/ConfigEntityProperty events once per class and hands the result to linq2db as its metadata.
using System;
using System.Collections;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using System.Runtime.CompilerServices;
using FreeSql.Internal.Model;
using LinqToDB.Common;
using LinqToDB.Mapping;
using LinqToDB.Metadata;
using Newtonsoft.Json;
using FsTable = FreeSql.DataAnnotations.TableAttribute;
using FsColumn = FreeSql.DataAnnotations.ColumnAttribute;

namespace FreeSql
{
    class DbMapping : IMetadataReader
    {
        internal class Column
        {
            public PropertyInfo Property;
            public FsColumn Attribute;
            public string Name;
            public bool IsPrimary, IsIdentity, IsJson;
            public ColumnInfo Info;
        }

        internal class Entity
        {
            public Type Type;
            public string Table;
            public bool Named;
            public List<Column> Columns = new List<Column>();
            public Dictionary<string, MappingAttribute[]> Members = new Dictionary<string, MappingAttribute[]>();
        }

        readonly DbContext _ctx;
        readonly ConcurrentDictionary<Type, Entity> _entities = new ConcurrentDictionary<Type, Entity>();
        readonly string _id = "FreeSqlMapping" + Guid.NewGuid().ToString("N");

        public DbMapping(DbContext ctx) { _ctx = ctx; }

        static bool IsUserClass(Type t) =>
            t.IsClass && t != typeof(string) && !t.IsArray && !typeof(IEnumerable).IsAssignableFrom(t)
            && t.GetCustomAttribute<CompilerGeneratedAttribute>() == null
            && !(t.Namespace ?? "").StartsWith("System") && !(t.Namespace ?? "").StartsWith("LinqToDB") && !(t.Namespace ?? "").StartsWith("Newtonsoft");

        static bool IsNavigationType(Type t) => IsUserClass(t);

        internal Entity Get(Type type) => _entities.GetOrAdd(type, Build);

        Entity Build(Type type)
        {
            var e = new Entity { Type = type };
            var fsTable = type.GetCustomAttribute<FsTable>(true);
            var table = new FsTable { Name = fsTable?.Name ?? type.Name, DisableSyncStructure = fsTable?.DisableSyncStructure ?? false };
            _ctx.AopEvents.RaiseConfigEntity(_ctx, new Aop.ConfigEntityEventArgs(type, table));
            e.Table = table.Name;
            e.Named = fsTable != null || table.Name != type.Name;
            // Build does not read [Index] or StringLength. FreeSql's CodeFirst uses them when it
            // creates or alters tables, and here no table is created from them.
            var props = type.GetProperties(BindingFlags.Public | BindingFlags.Instance).Where(p => p.CanRead && p.CanWrite && p.GetIndexParameters().Length == 0).ToList();
            foreach (var p in props)
            {
                var a = p.GetCustomAttribute<FsColumn>(true);
                var col = new FsColumn { Name = a?.Name, IsIdentity = a?.IsIdentity ?? false, IsPrimary = a?.IsPrimary ?? false, IsIgnore = a?.IsIgnore ?? false, CanInsert = a?.CanInsert ?? true, CanUpdate = a?.CanUpdate ?? true, StringLength = a?.StringLength ?? 0, MapType = a?.MapType ?? p.PropertyType, DbType = a?.DbType };
                _ctx.AopEvents.RaiseConfigEntityProperty(_ctx, new Aop.ConfigEntityPropertyEventArgs(type, p, col));
                bool json = p.GetCustomAttribute<DataAnnotations.JsonMapAttribute>(true) != null && _ctx.JsonMap;
                if (col.IsIgnore || (IsNavigationType(p.PropertyType) && !json) || (!json && typeof(IEnumerable).IsAssignableFrom(p.PropertyType) && p.PropertyType != typeof(string) && p.PropertyType != typeof(byte[])))
                    continue;
                e.Columns.Add(new Column
                {
                    Property = p, Attribute = col, Name = col.Name ?? p.Name, IsPrimary = col.IsPrimary || col.IsIdentity, IsIdentity = col.IsIdentity, IsJson = json,
                    Info = new ColumnInfo { CsName = p.Name, CsType = p.PropertyType, Attribute = col }
                });
            }
            if (!e.Columns.Any(c => c.IsPrimary))
                foreach (var c in e.Columns.Where(c => string.Equals(c.Name, "Id", StringComparison.OrdinalIgnoreCase)))
                    c.IsPrimary = true;
            foreach (var p in props)
            {
                var c = e.Columns.FirstOrDefault(x => x.Property == p);
                e.Members[p.Name] = c != null ? ColumnAttributes(c) : NavigationAttributes(e, p, props);
            }
            return e;
        }

        static MappingAttribute[] ColumnAttributes(Column c)
        {
            var la = new LinqToDB.Mapping.ColumnAttribute(c.Name) { IsPrimaryKey = c.IsPrimary, IsIdentity = c.IsIdentity, SkipOnInsert = c.IsIdentity || !c.Attribute.CanInsert, SkipOnUpdate = c.IsIdentity || c.IsPrimary || !c.Attribute.CanUpdate };
            if (!string.IsNullOrEmpty(c.Attribute.DbType)) la.DbType = c.Attribute.DbType;
            var t = Nullable.GetUnderlyingType(c.Property.PropertyType) ?? c.Property.PropertyType;
            var map = Nullable.GetUnderlyingType(c.Attribute.MapType) ?? c.Attribute.MapType;
            if (map != t && map == typeof(int)) la.DataType = LinqToDB.DataType.Int32;
            if (map != t && map == typeof(string)) la.DataType = LinqToDB.DataType.NVarChar;
            if (!c.IsJson) return new MappingAttribute[] { la };
            la.DataType = LinqToDB.DataType.NText;
            return new MappingAttribute[] { la, new ValueConverterAttribute { ValueConverter = JsonConverterFor(c.Property.PropertyType) } };
        }

        /// <summary>A [JsonMap] property is written as JSON text and read back into its class.</summary>
        static IValueConverter JsonConverterFor(Type t)
        {
            var m = Expression.Parameter(t, "m");
            var s = Expression.Parameter(typeof(string), "s");
            var to = Expression.Lambda(Expression.Call(typeof(JsonConvert).GetMethod(nameof(JsonConvert.SerializeObject), new[] { typeof(object) }), Expression.Convert(m, typeof(object))), m);
            var from = Expression.Lambda(Expression.Call(typeof(JsonConvert), nameof(JsonConvert.DeserializeObject), new[] { t }, s), s);
            return (IValueConverter)Activator.CreateInstance(typeof(ValueConverter<,>).MakeGenericType(t, typeof(string)), to, from, false);
        }

        /// <summary>
        /// A navigation property joins the other class by [Navigate(key)] (this class's key property), else by a
        /// property of this class named as the other's key, else through another navigation whose class has that key.
        /// </summary>
        MappingAttribute[] NavigationAttributes(Entity e, PropertyInfo p, List<PropertyInfo> props)
        {
            // A collection property, even one carrying [Navigate], gets NotColumn here and is
            // never loaded. FreeSql maps such a property as a one-to-many navigation.
            if (!IsNavigationType(p.PropertyType) || p.GetCustomAttribute<FsColumn>(true)?.IsIgnore == true)
                return new MappingAttribute[] { new NotColumnAttribute() };
            var otherKey = KeyOf(p.PropertyType);
            if (otherKey == null) return new MappingAttribute[] { new NotColumnAttribute() };
            var bind = p.GetCustomAttribute<DataAnnotations.NavigateAttribute>(true)?.Bind
                ?? props.FirstOrDefault(x => x.Name == otherKey.Name && !IsNavigationType(x.PropertyType))?.Name;
            if (bind != null)
                return new MappingAttribute[] { new AssociationAttribute { ThisKey = bind, OtherKey = otherKey.Name, CanBeNull = true } };
            foreach (var via in props.Where(x => x != p && x.GetCustomAttribute<DataAnnotations.NavigateAttribute>(true) != null))
            {
                var viaKey = via.PropertyType.GetProperty(otherKey.Name);
                if (viaKey == null) continue;
                var a = Expression.Parameter(e.Type, "a");
                var o = Expression.Parameter(p.PropertyType, "o");
                Expression left = Expression.Property(o, otherKey), right = Expression.Property(Expression.Property(a, via), viaKey);
                var common = typeof(Nullable<>).MakeGenericType(Nullable.GetUnderlyingType(left.Type) ?? left.Type);
                var pred = Expression.Lambda(Expression.Equal(Expression.Convert(left, common), Expression.Convert(right, common)), a, o);
                return new MappingAttribute[] { new AssociationAttribute { Predicate = pred, CanBeNull = true } };
            }
            return new MappingAttribute[] { new NotColumnAttribute() };
        }

        /// <summary>The key of a class: its IsPrimary or IsIdentity column, else a property named Id.</summary>
        static PropertyInfo KeyOf(Type t)
        {
            var props = t.GetProperties(BindingFlags.Public | BindingFlags.Instance);
            return props.FirstOrDefault(p => p.GetCustomAttribute<FsColumn>(true) is FsColumn c && (c.IsPrimary || c.IsIdentity))
                ?? props.FirstOrDefault(p => string.Equals(p.Name, "Id", StringComparison.OrdinalIgnoreCase));
        }

        public MappingAttribute[] GetAttributes(Type type)
        {
            if (!IsUserClass(type)) return Array.Empty<MappingAttribute>();
            var e = Get(type);
            return e.Named ? new MappingAttribute[] { new LinqToDB.Mapping.TableAttribute(e.Table) } : Array.Empty<MappingAttribute>();
        }

        public MappingAttribute[] GetAttributes(Type type, MemberInfo memberInfo)
        {
            if (!IsUserClass(type) || !(memberInfo is PropertyInfo)) return Array.Empty<MappingAttribute>();
            return Get(type).Members.TryGetValue(memberInfo.Name, out var a) ? a : Array.Empty<MappingAttribute>();
        }

        public MemberInfo[] GetDynamicColumns(Type type) => Array.Empty<MemberInfo>();

        public string GetObjectID() => _id;
    }
}
