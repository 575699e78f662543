/*
 * PropertyItem holds one editable parameter: its category, display name, visibility, edit type,
 * numeric bounds, read-only flag and value. The value may be a single object or an array. GetValue
 * and SetValue take an index, but they use it only when the stored value is an array. Otherwise
 * they return or replace the whole value. IsArray is worked out from the current value on every
 * call, so assigning an array or a scalar to Value changes how both methods behave right away.
 */
using System;
using System.Windows.Forms;
using Evmenex.DMCMotion.Motions;
using System.ComponentModel;

namespace Evmenex.DMCMotion.Forms.Controls
{
    //--------------------------------------------------------------------------
    /// <summary>
    /// 属性类。
    /// </summary>
    //--------------------------------------------------------------------------
    public class PropertyItem
    {
        #region Fields
        private string _CategoryName = null;
        private string _DisplayName = null;
        private bool _Visible = true;
        private PropertyEditTypes _EditType = PropertyEditTypes.None;
        /// <summary>
        /// The defaults of -1e+11 and 1e+11 leave the range effectively open until a caller narrows
        /// it, and nothing in this class compares Value with MinValue or MaxValue.
        /// </summary>
        private double _MinValue = -1e+11;
        private double _MaxValue = 1e+11;
        /// <summary>
        /// Holds either a scalar or a System.Array, and IsArray, GetValue and SetValue all branch
        /// on which one it is at run time.
        /// </summary>
        private object _Value = null;
        private bool _IsReadOnly = false;
        #endregion

        #region Properties
        //--------------------------------------------------------------------------
        /// <summary>
        /// Category的名称。
        /// </summary>
        //--------------------------------------------------------------------------
        public string CategoryName
        {
            get { return _CategoryName; }
            set { _CategoryName = value; }
        }

        //--------------------------------------------------------------------------
        /// <summary>
        /// 参数的名称。
        /// </summary>
        //--------------------------------------------------------------------------
        public string DisplayName
        {
            get { return _DisplayName; }
            set { _DisplayName = value; }
        }

        //--------------------------------------------------------------------------
        /// <summary>
        /// 用于显示参数的对象是隐藏或者显示。
        /// </summary>
        //--------------------------------------------------------------------------
        public bool Visible
        {
            get { return _Visible; }
            set { _Visible = value; }
        }

        //--------------------------------------------------------------------------
        /// <summary>
        /// 用于编辑参数的对象。
        /// </summary>
        //--------------------------------------------------------------------------
        public PropertyEditTypes EditType
        {
            get { return _EditType; }
            set { _EditType = value; }
        }

        //--------------------------------------------------------------------------
        /// <summary>
        /// 数据的最小值。
        /// </summary>
        //--------------------------------------------------------------------------
        public double MinValue
        {
            get { return _MinValue; }
            set { _MinValue = value; }
        }

        //--------------------------------------------------------------------------
        /// <summary>
        /// 数据的最大值。
        /// </summary>
        //--------------------------------------------------------------------------
        public double MaxValue
        {
            get { return _MaxValue; }
            set { _MaxValue = value; }
        }

        //--------------------------------------------------------------------------
        /// <summary>
        /// 参数的数据。
        /// </summary>
        //--------------------------------------------------------------------------
        public object Value
        {
            get { return _Value; }
            set { _Value = value; }
        }

        //--------------------------------------------------------------------------
        /// <summary>
        /// 是否只读，此时只读的它的值在画面上不能修改
        /// </summary>
        //--------------------------------------------------------------------------
        public bool IsReadOnly
        {
            get { return _IsReadOnly; }
            set { _IsReadOnly = value; }
        }

        public bool IsArray
        {
            get
            {
                // A null value counts as not an array, so GetValue returns null and SetValue
                // replaces it, whatever index is passed.
                if (_Value == null) return false;
                else if (_Value is System.Array)
                {
                    return true;
                }
                else { return false; }
            }
        }
        #endregion

        /// <summary>
        /// For a non-array value the index is ignored and the whole value comes back; for an array,
        /// an index outside its bounds, such as 3 on a three-element array, makes Array.GetValue
        /// throw.
        /// </summary>
        public object GetValue(int index)
        {
            if (!IsArray) return _Value;
            else
            {
                // The cast cannot give null here, because IsArray has already confirmed that the
                // value is an Array.
                Array value = _Value as Array;
                return value.GetValue(index);
            }
        }

        public void SetValue(int index, object value)
        {
            // With a scalar stored, index 5 and value 2.0 simply make Value equal 2.0; if the new
            // value is itself an array, later calls index into it.
            if (!IsArray)
            {
                _Value = value;
            }
            else
            {
                Array v = _Value as Array;
                // Writes into the existing array in place, so any other holder of the same array
                // sees the change, and a value the element type cannot accept makes Array.SetValue
                // throw.
                v.SetValue(value, index);
            }
        }

    }
}
