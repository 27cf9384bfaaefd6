using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;
using LazyCache;

namespace Lanterex
{
  /// <summary>
  /// Process-wide response cache. Keys mirrors the cached entries so that callers can remove a
  /// whole group of them by prefix.
  /// </summary>
  public static class CacheService
  {
    public static readonly HashSet<string> Keys = new HashSet<string>();
    private static readonly IAppCache CachingService = new CachingService();

    /// <summary>
    /// The key is recorded before the lookup. This way even an entry that is still loading can be
    /// found later by RemoveWithPrefix.
    /// </summary>
    public static async Task<HttpResponseMessage> GetOrAddAsync(string key,
      Func<Task<HttpResponseMessage>> getter)
    {
      lock (Keys) Keys.Add(key);
      return await CachingService.GetOrAddAsync(key, getter);
    }

    /// <summary>
    /// Drops one entry from both the key set and the cache. A key that is not present is simply
    /// ignored.
    /// </summary>
    public static void Remove(string key)
    {
      lock (Keys) Keys.Remove(key);
      CachingService.Remove(key);
    }

    /// <summary>
    /// Removes every cached entry whose key starts with the prefix. An empty prefix matches every
    /// key.
    /// </summary>
    public static void RemoveWithPrefix(string prefix)
    {
      // Entries are evicted while the set is only being read. The set is pruned afterwards,
      // because removing from a HashSet during its own enumeration would throw. The set is
      // locked throughout, as on every change, since requests on other threads change it.
      lock (Keys)
      {
        foreach (var key in Keys.Where(a => a.StartsWith(prefix)))
          CachingService.Remove(key);
        Keys.RemoveWhere(a => a.StartsWith(prefix));
      }
    }
  }
}
