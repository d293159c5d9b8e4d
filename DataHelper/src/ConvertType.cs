using System;

namespace DataHelper
{
    /// <summary>The type test and conversion that MSAccessHelper and StringHelper call.</summary>
    public static class ConvertType
    {
        /// <summary>True for the numeric types, nullable ones included (int?, decimal?, …).</summary>
        public static bool IsNumericType(Type type)
        {
            switch (Type.GetTypeCode(Nullable.GetUnderlyingType(type) ?? type))
            {
                case TypeCode.Byte:
                case TypeCode.SByte:
                case TypeCode.Int16:
                case TypeCode.UInt16:
                case TypeCode.Int32:
                case TypeCode.UInt32:
                case TypeCode.Int64:
                case TypeCode.UInt64:
                case TypeCode.Single:
                case TypeCode.Double:
                case TypeCode.Decimal:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>The value as T; null gives default(T), e.g. a null DateTime? gives DateTime.MinValue.</summary>
        public static T To<T>(object value)
        {
            if (value == null)
            {
                return default(T);
            }
            return (T)Convert.ChangeType(value, typeof(T));
        }
    }
}
