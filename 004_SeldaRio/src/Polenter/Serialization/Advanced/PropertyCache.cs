/*
 * Caches a PropertyInfo list per Type; an unknown type yields null, so callers build the list and
 * store it with Add.
 */
using System.Collections.Generic;
using System.Reflection;

namespace Polenter.Serialization.Advanced
{
  internal class PropertyCache
  {
    private readonly Dictionary<System.Type, IList<PropertyInfo>> _cache = new Dictionary<System.Type, IList<PropertyInfo>>();

    public IList<PropertyInfo> TryGetPropertyInfos(System.Type type)
    {
      if (!_cache.ContainsKey(type)) return null;
      return _cache[type];
    }

    public void Add(System.Type key, IList<PropertyInfo> value)
    {
      // Throws on a type already cached.
      _cache.Add(key, value);
    }
  }
}
