/*
 * Holds a name, display name, category, type and value, all fixed at construction except Value.
 * CustomPropertyDescriptor reads each of them, and DisplayName falls back to Name when no display
 * name is given.
 */
using System;

namespace Evmenex.DMCMotion.Forms.PropertyUtil
{
    /// <summary>
    /// 动态属性：名称、类型与值，由DynPropertyManager作为一个属性交给属性表格显示和编辑。
    /// </summary>
    public class DynProperty
    {
        private string _Name = null;
        private string _DisplayName = null;
        private string _Category = null;
        private Type _Type = typeof(string);
        private object _Value = null;

        public DynProperty(string name, string displayname, string category, Type type, object value)
        {
            _Name = name;
            _DisplayName = displayname;
            _Category = category;
            // Passed on as the descriptor's PropertyType; Value is never checked against it.
            _Type = type;
            _Value = value;
        }

        /// <summary>
        /// 名称，在一个DynPropertyManager中唯一
        /// </summary>
        public string Name
        {
            get { return _Name; }
        }

        /// <summary>
        /// 显示名称，为空时显示Name
        /// </summary>
        public string DisplayName
        {
            // For example, a property named "Speed" with an empty display name shows as "Speed".
            get { return string.IsNullOrEmpty(_DisplayName) ? _Name : _DisplayName; }
        }

        /// <summary>
        /// 分类
        /// </summary>
        public string Category
        {
            get { return _Category; }
        }

        /// <summary>
        /// 值的类型
        /// </summary>
        public Type Type
        {
            get { return _Type; }
        }

        /// <summary>
        /// 值
        /// </summary>
        public object Value
        {
            get { return _Value; }
            // Any object is accepted here, including one whose type does not match Type.
            set { _Value = value; }
        }
    }
}
