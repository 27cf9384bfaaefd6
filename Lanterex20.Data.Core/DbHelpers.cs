using System;
using System.Collections.Generic;
using System.Data;

namespace Lanterex20.Data.Core
{
    public static class DbHelpers
    {
        /// <summary>
        /// The DbType that binds a DataColumn's value, indexed by the TypeCode of its DataType.
        /// </summary>
        public static readonly Dictionary<TypeCode, DbType> DbTypes = new Dictionary<TypeCode, DbType>
        {
            { TypeCode.Boolean, DbType.Boolean },
            { TypeCode.Int32, DbType.Int32 },
            { TypeCode.Decimal, DbType.Decimal },
            { TypeCode.DateTime, DbType.DateTime },
            { TypeCode.String, DbType.String },
        };
    }
}
