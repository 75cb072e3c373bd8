/*
 * Fills a derived proxy from any source object by reflection. Each public proxy property whose
 * name also exists on the source gets that source property's value. A null source copies nothing.
 */
using System.Reflection;

namespace MSProjectUtilities.Proxies
{
    public abstract class MSProjectProxyBase
    {
        public object SourceObject { get; protected set; }

        protected virtual void CreateFromSource(object source)
        {
            if (source == null)
            {
                return;
            }
            var myProperties = this.GetType().GetProperties();
            var sourceType = source.GetType();
            foreach (var myProperty in myProperties)
            {
                var sourceProperty = sourceType.GetProperty(myProperty.Name);
                // SourceObject is excluded so that a source property with the same name cannot
                // replace the proxy's own reference.
                if (myProperty.Name != nameof(SourceObject) && sourceProperty != null)
                {
                    var value = sourceProperty.GetValue(source);
                    myProperty.SetValue(this, value);
                }
            }
        }
    }
}
