/*
 * Reports whether a type is defined in the same assembly as System.Object.
 */
using System;

namespace CyraVik.WPF.Extended
{
    public static class TypeHelper
    {
        public static bool IsSystemType(this Type type)
        {
            return type.Assembly == typeof(object).Assembly;
        }
    }
}
