/*
 * Extension method that reports whether a type is a closed form of a given open generic
 * definition. It checks every interface the type implements, including inherited ones, then the
 * type itself, then repeats the same checks up the base-class chain.
 */
using System;
using System.Reflection;

namespace ElvaZa.IPMDAR.Helpers
{
    public static class ReflectionHelpers
    {

        /// <summary>
        /// Checks if <paramref name="givenType"/> extends (or implements) <paramref name="genericType"/> as its generic type.
        /// </summary>

        public static bool IsAssignableToGenericType(this Type givenType, Type genericType)
        {
            var interfaceTypes = givenType.GetInterfaces();

            foreach (var it in interfaceTypes)
            {
                // Only an open definition such as typeof(IEnumerable<>) can match here, because
                // GetGenericTypeDefinition never returns a closed type; passing a closed type
                // always yields false.
                if (it.IsGenericType && it.GetGenericTypeDefinition() == genericType)
                {
                    return true;
                }
            }

            if (givenType.IsGenericType && givenType.GetGenericTypeDefinition() == genericType)
            {
                return true;
            }

            Type baseType = givenType.BaseType;

            if (baseType == null)
            {
                return false;
            }

            // The recursion ends at a type with no base class (object or an interface), which
            // gives false. For example, List<int> against IEnumerable<> matches in the interface
            // loop before any base class is visited.
            return IsAssignableToGenericType(baseType, genericType);
        }
    }
}
