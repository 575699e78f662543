/*
 * Event data for a property edit: the edited PropertyItem, the index into its value array and the
 * new value, all set once in the constructor and exposed read-only.
 */
using System;

namespace Evmenex.DMCMotion.Forms.Controls
{
    public class PropertyEditValueChangedEventArgs : EventArgs
    {
        PropertyItem _Item = null;
        public PropertyItem Item
        {
            get { return _Item; }
        }
        int _ValueIndex = 0;
        public int ValueIndex
        {
            get { return _ValueIndex; }
        }
        object _Value = null;
        public object Value
        {
            get { return _Value; }
        }

        /// <summary>
        /// valueindex is the value-array slot that changed, such as an axis index for per-axis
        /// items.
        /// </summary>
        public PropertyEditValueChangedEventArgs(PropertyItem item, int valueindex, object value)
        {
            _Item = item;
            _ValueIndex = valueindex;
            _Value = value;
        }
    }
}
