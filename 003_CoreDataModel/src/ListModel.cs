/*
 * Wraps a List<T> in a BaseModel-derived object, with implicit conversions between the two.
 */
using System.Collections.Generic;

namespace Core.DataModel
{
    public class ListModel<T> : BaseModel
    {
        public List<T> Items { get; set; }

        public ListModel() { }

        public ListModel(IEnumerable<T> collection)
        {
            // A null collection leaves Items null; otherwise the items are copied into a new list.
            if (collection != null)
            {
                this.Items = new List<T>(collection);
            }
        }

        public static implicit operator ListModel<T>(List<T> collection)
        {
            return new ListModel<T>(collection);
        }

        public static implicit operator List<T>(ListModel<T> collection)
        {
            // Hands back Items itself, not a copy.
            return (collection != null) ? collection.Items : null;
        }
    }
}
