/*
 * Keeps an observable list of items keyed by a string id that each subclass defines, and
 * reconciles incoming batches into it. Set makes the list match the batch, Merge only adds or
 * refreshes, and Add does the same for one item. When an id is already present, the subclass
 * copies fields onto the existing instance, so references held elsewhere stay valid.
 */
using System.Collections.ObjectModel;
using System.Linq;

namespace SybeTia.CCLib.Storage
{
    public abstract class BaseStorage<T> where T : class
    {
        /// <summary>
        /// Created once and never replaced, so bindings to this collection keep seeing every later
        /// change.
        /// </summary>
        public ObservableCollection<T> Content { get; private set; } = [];

        public abstract string GetItemId(T item);

        protected abstract void UpdateItem(T existing, T updated);

        /// <summary>
        /// Example: content ids A,B and incoming B,C leave B updated in place, C appended and A
        /// removed. If the batch repeats an id, the first copy is added and later copies update it.
        /// </summary>
        public virtual void Set(IEnumerable<T> items)
        {
            var itemsList = items.ToList();
            var receivedIds = new HashSet<object>(itemsList.Select(GetItemId));

            // Walks backwards so that RemoveAt does not shift the indices still to visit.
            for (int i = Content.Count - 1; i >= 0; i--)
            {
                var existingId = GetItemId(Content[i]);
                if (!receivedIds.Contains(existingId))
                {
                    Content.RemoveAt(i);
                }
            }

            foreach (var item in itemsList)
            {
                var itemId = GetItemId(item);

                var indexedItem = Content.Select((value, index) => new { value, index }).FirstOrDefault(x => GetItemId(x.value).Equals(itemId));

                if (indexedItem != null)
                {
                    var existing = indexedItem.value;
                    UpdateItem(existing, item);
                    // Reassigning the same instance raises a Replace notification, so observers
                    // redraw the updated fields.
                    Content[indexedItem.index] = existing;
                }
                else
                {
                    Content.Add(item);
                }
            }
        }

        public virtual void Merge(IEnumerable<T> items)
        {
            var itemsList = items.ToList();
            var receivedIds = new HashSet<object>(itemsList.Select(GetItemId));

            foreach (var item in itemsList)
            {
                var itemId = GetItemId(item);
                var indexedItem = Content.Select((value, index) => new { value, index }).FirstOrDefault(x => GetItemId(x.value).Equals(itemId));

                if (indexedItem != null)
                {
                    var existing = indexedItem.value;
                    UpdateItem(existing, item);
                    Content[indexedItem.index] = existing;
                }
                else
                {
                    Content.Add(item);
                }
            }
        }

        public virtual void Clear()
        {
            Content.Clear();
        }

        public virtual bool Remove(T item)
        {
            return Content.Remove(item);
        }

        /// <summary>
        /// Ids are compared with string equality, so the argument must be the same string GetItemId
        /// produces; an id of any other type never matches.
        /// </summary>
        public virtual T? GetById(object id)
        {
            return Content.FirstOrDefault(x => GetItemId(x).Equals(id));
        }

        /// <summary>
        /// Returns true when the item is appended and false when it was copied onto an existing
        /// entry with the same id.
        /// </summary>
        public virtual bool Add(T item)
        {
            var itemId = GetItemId(item);
            var indexedItem = Content.Select((value, index) => new { value, index }).FirstOrDefault(x => GetItemId(x.value).Equals(itemId));

            if (indexedItem != null)
            {
                var existing = indexedItem.value;
                UpdateItem(existing, item);
                Content[indexedItem.index] = existing;
                return false;
            }
            else
            {
                Content.Add(item);
                return true;
            }
        }
    }
}
