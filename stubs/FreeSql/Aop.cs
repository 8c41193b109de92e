// Stand-in for FreeSql's Aop hooks (IFreeSql.Aop): CommandBefore, AuditValue, ConfigEntity, ConfigEntityProperty.
using System;
using System.Data.Common;
using System.Reflection;
using FreeSql.DataAnnotations;
using FreeSql.Internal.Model;

namespace FreeSql
{
    public interface IAop
    {
        /// <summary>Raised before each command runs.</summary>
        event EventHandler<Aop.CommandBeforeEventArgs> CommandBefore;
        /// <summary>Raised for each column value written by Insert or Update.SetSource; the handler may change the value.</summary>
        event EventHandler<Aop.AuditValueEventArgs> AuditValue;
        /// <summary>Raised once per entity class when its mapping is built.</summary>
        event EventHandler<Aop.ConfigEntityEventArgs> ConfigEntity;
        /// <summary>Raised once per property when its entity's mapping is built.</summary>
        event EventHandler<Aop.ConfigEntityPropertyEventArgs> ConfigEntityProperty;
    }
}

namespace FreeSql.Aop
{
    public class CommandBeforeEventArgs : EventArgs
    {
        public CommandBeforeEventArgs(DbCommand command) { Command = command; }
        public DbCommand Command { get; }
    }

    public class AuditValueEventArgs : EventArgs
    {
        public AuditValueEventArgs(ColumnInfo column, PropertyInfo property, object value)
        {
            Column = column; Property = property; Value = value;
        }
        public ColumnInfo Column { get; }
        public PropertyInfo Property { get; }
        public object Value { get; set; }
    }

    public class ConfigEntityEventArgs : EventArgs
    {
        public ConfigEntityEventArgs(Type entityType, TableAttribute modifyResult)
        {
            EntityType = entityType; ModifyResult = modifyResult;
        }
        public Type EntityType { get; }
        public TableAttribute ModifyResult { get; }
    }

    public class ConfigEntityPropertyEventArgs : EventArgs
    {
        public ConfigEntityPropertyEventArgs(Type entityType, PropertyInfo property, ColumnAttribute modifyResult)
        {
            EntityType = entityType; Property = property; ModifyResult = modifyResult;
        }
        public Type EntityType { get; }
        public PropertyInfo Property { get; }
        public ColumnAttribute ModifyResult { get; }
    }
}

namespace FreeSql.Internal.Model
{
    /// <summary>A mapped column: its C# name and type and its (configured) attribute.</summary>
    public class ColumnInfo
    {
        public string CsName { get; set; }
        public Type CsType { get; set; }
        public ColumnAttribute Attribute { get; set; }
    }
}
