// Stands in for the EnumerableExtensions of the old Unity container (Microsoft.Practices.ObjectBuilder2),
// which the served Unity 5 no longer has.
using System;
using System.Collections.Generic;

namespace Microsoft.Practices.ObjectBuilder2
{
    public static class EnumerableExtensions
    {
        public static void ForEach<TItem>(this IEnumerable<TItem> sequence, Action<TItem> action)
        {
            foreach (var item in sequence)
                action(item);
        }
    }
}
