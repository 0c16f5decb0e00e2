/*
 * A string-keyed bag of mixed values for statistics items. Each typed Add method boxes its value
 * and stores it through one shared insert-or-replace path. Nested containers are stored as plain
 * values. The contents can be read back as a read-only view or rendered as one text line per
 * entry.
 */
namespace SteamLayerWrap
{
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Runtime.InteropServices;
    using System.Text;

    public class StatItemContainer
    {
        /// <summary>
        /// Values are stored as object, so ints, floats and booleans are boxed; readers must cast
        /// back to the type that was added.
        /// </summary>
        private readonly Dictionary<string, object> _values;

        public StatItemContainer()
        {
            Dictionary<string, object> dictionary1 = new Dictionary<string, object>();
            this._values = dictionary1;
            return;
        }

        public void AddString(string key, string value)
        {
            this.AddObject(key, value);
            return;
        }

        public void AddInt32(string key, int value)
        {
            this.AddObject(key, value);
            return;
        }

        /// <summary>
        /// The U1 attribute marshals the flag as a single byte when this method is called across
        /// the native boundary.
        /// </summary>
        public void AddBoolean(string key, [MarshalAs(UnmanagedType.U1)] bool value)
        {
            this.AddObject(key, value);
            return;
        }

        /// <summary>
        /// A nested container is stored by reference, so later additions to it show up through this
        /// container as well.
        /// </summary>
        public void AddClass(string key, StatItemContainer value)
        {
            this.AddObject(key, value);
            return;
        }

        public void AddSingle(string key, float value)
        {
            this.AddObject(key, value);
            return;
        }

        /// <summary>
        /// ReadOnlyDictionary wraps the live dictionary rather than copying it, so the view
        /// reflects any entries added after it was returned.
        /// </summary>
        public IReadOnlyDictionary<string, object> GetItems()
        {
            return new ReadOnlyDictionary<string, object>(this._values);
        }

        /// <summary>
        /// Entries come out in dictionary enumeration order. Nested containers print their own
        /// multi-line ToString inside the owning line.
        /// </summary>
        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            foreach (KeyValuePair<string, object> pair in this._values)
            {
                sb.AppendFormat("{0} - {1}", pair.Key, pair.Value).AppendLine();
            }
            return sb.ToString();
        }

        /// <summary>
        /// Last write wins for a key. For example, AddInt32("a", 1) followed by AddString("a", "x")
        /// leaves one entry, "a" = "x". A null key makes ContainsKey throw ArgumentNullException.
        /// </summary>
        private void AddObject(string key, object value)
        {
            if (this._values.ContainsKey(key))
            {
                this._values[key] = value;
            }
            else
            {
                this._values.Add(key, value);
            }
            return;
        }
    }
}
