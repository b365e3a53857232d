/*
 * Gives each distinct item a stable index in first-seen order, appending unseen items to Items.
 */
using System.Collections.Generic;


namespace Polenter.Serialization.Core.Binary
{
  internal sealed class IndexGenerator<T>
  {
    private readonly List<T> _items = new List<T>();

    public IList<T> Items
    {
      get { return _items; }
    }

    public int GetIndexOfItem(T item)
    {
      int index = _items.IndexOf(item);
      if (index > -1)
      {
        // jeste element w liscie
        return index;
      }
      else
      {
        // nie ma elementu w liscie
        _items.Add(item);
        // Appended last: with two items held, a new one gets index 2.
        return _items.Count - 1;
      }

    }
  }
}
