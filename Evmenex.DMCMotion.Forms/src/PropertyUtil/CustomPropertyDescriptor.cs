/*
 * Presents one DynProperty as a writable descriptor. Get and set go straight to DynProperty.Value
 * and ignore the component argument. The type, display name and category come from the
 * DynProperty, with the base category used when its own is empty. Reset is not supported, and
 * ShouldSerializeValue always reports false.
 */
using System;
using System.ComponentModel;

namespace Evmenex.DMCMotion.Forms.PropertyUtil
{
    /// <summary>
    /// 一个DynProperty的属性描述符：读写DynProperty.Value，显示名称与分类取自DynProperty。
    /// </summary>
    public class CustomPropertyDescriptor : PropertyDescriptor
    {
        private DynProperty _Property = null;

        /// <summary>
        /// Only the reference is kept, and the descriptor's name is DynProperty.Name.
        /// </summary>
        public CustomPropertyDescriptor(ref DynProperty property, Attribute[] attrs)
            : base(property.Name, attrs)
        {
            _Property = property;
        }

        public override bool CanResetValue(object component)
        {
            return false;
        }

        public override Type ComponentType
        {
            get { return typeof(DynPropertyManager); }
        }

        public override object GetValue(object component)
        {
            return _Property.Value;
        }

        public override bool IsReadOnly
        {
            get { return false; }
        }

        public override Type PropertyType
        {
            get { return _Property.Type; }
        }

        public override void ResetValue(object component)
        {
        }

        /// <summary>
        /// The value is stored without conversion, then ValueChanged is raised so listeners can
        /// refresh.
        /// </summary>
        public override void SetValue(object component, object value)
        {
            _Property.Value = value;
            OnValueChanged(component, EventArgs.Empty);
        }

        public override bool ShouldSerializeValue(object component)
        {
            return false;
        }

        public override string DisplayName
        {
            get { return _Property.DisplayName; }
        }

        public override string Category
        {
            // An empty category falls back to the base descriptor's category.
            get { return string.IsNullOrEmpty(_Property.Category) ? base.Category : _Property.Category; }
        }
    }
}
