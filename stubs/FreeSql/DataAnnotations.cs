// Stand-in for FreeSql's mapping attributes (FreeSql.DataAnnotations): Table, Column, Index, Navigate, JsonMap.
// They are read by DbMapping, which hands the mapping on to linq2db.
using System;

namespace FreeSql.DataAnnotations
{
    [AttributeUsage(AttributeTargets.Class)]
    public class TableAttribute : Attribute
    {
        public string Name { get; set; }
        public bool DisableSyncStructure { get; set; }
    }

    [AttributeUsage(AttributeTargets.Property)]
    public class ColumnAttribute : Attribute
    {
        public string Name { get; set; }
        public bool IsIdentity { get; set; }
        public bool IsPrimary { get; set; }
        public bool IsIgnore { get; set; }
        /// <summary>false for a column the table works out itself (computed): never written.</summary>
        public bool CanInsert { get; set; } = true;
        public bool CanUpdate { get; set; } = true;
        /// <summary>Text length; -1 is unlimited.</summary>
        public int StringLength { get; set; }
        public Type MapType { get; set; }
        public string DbType { get; set; }
    }

    [AttributeUsage(AttributeTargets.Class, AllowMultiple = true)]
    public class IndexAttribute : Attribute
    {
        public IndexAttribute(string name, string fields, bool isUnique = false)
        {
            Name = name; Fields = fields; IsUnique = isUnique;
        }
        public string Name { get; }
        public string Fields { get; }
        public bool IsUnique { get; }
    }

    /// <summary>Navigation property: Bind names the foreign key property of this class that holds the other class's key.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class NavigateAttribute : Attribute
    {
        public NavigateAttribute(string bind) { Bind = bind; }
        public string Bind { get; }
    }

    /// <summary>The property is stored as JSON text (after IFreeSql.UseJsonMap()).</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class JsonMapAttribute : Attribute { }
}
