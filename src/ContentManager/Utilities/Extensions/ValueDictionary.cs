using System.Collections.Generic;

namespace Utilities.Extensions
{
    /// <summary>
    /// Dictionary of values keyed by TKey.
    /// </summary>
    public class ValueDictionary<TKey, TValue> : Dictionary<TKey, TValue>
    {
    }
}
