/*
 * Holds DynProperty items with unique names and acts as its own type descriptor, so a property
 * grid bound to an instance lists each item as a property. Add keeps names unique, and
 * GetProperties with attributes wraps every item in a CustomPropertyDescriptor. The other
 * descriptor members return TypeDescriptor's defaults for this instance.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Evmenex.DMCMotion.Forms.PropertyUtil
{
    public class DynPropertyManager : System.Collections.CollectionBase, ICustomTypeDescriptor
    {
        public void Add(DynProperty value)
        {
            int IndexSame = -1;	// Value中的Key是否与添加的新Key相同    	
            if (value != null)
            {
                if (this.List.Count > 0)
                {
                    IList<DynProperty> dynLst = new List<DynProperty>();
                    for (int i = 0; i < this.List.Count; i++)
                    {
                        DynProperty dyn = this.List[i] as DynProperty;
                        if (value.Name == dyn.Name)
                            IndexSame = i;
                        dynLst.Add(dyn);
                    }
                    // A name already present keeps the existing item and drops the new one, so
                    // [A,B] plus another B stays [A,B], while [A,B] plus C becomes [A,B,C] in the
                    // same order.
                    if (IndexSame == -1)
                        dynLst.Add(value);
                    this.List.Clear();
                    foreach (DynProperty dyn in dynLst)
                    {
                        DynProperty d = dyn as DynProperty;
                        this.List.Add(d);
                    }
                }
                else
                    this.List.Add(value);

            }
        }
        public void Remove(DynProperty value)
        {
            // Null is ignored; CollectionBase throws ArgumentException for an item that is not in
            // the list, matched by Equals.
            if (value != null)
                if (this.List.Count > 0)
                    this.List.Remove(value);
        }
        // 索引
        public DynProperty this[int index]
        {
            get { return (DynProperty)List[index]; }
            // Setting by index skips Add's name check, so it can create duplicate names.
            set { List[index] = value; }
        }
        #region ICustomTypeDescriptor 成员

        public AttributeCollection GetAttributes()
        {
            // Passing true makes TypeDescriptor ignore this class's own ICustomTypeDescriptor,
            // which avoids calling back into these methods.
            return TypeDescriptor.GetAttributes(this, true);
        }

        public string GetClassName()
        {
            return TypeDescriptor.GetClassName(this, true);
        }

        public string GetComponentName()
        {
            return TypeDescriptor.GetComponentName(this, true);
        }

        public TypeConverter GetConverter()
        {
            return TypeDescriptor.GetConverter(this, true);
        }

        public EventDescriptor GetDefaultEvent()
        {
            return TypeDescriptor.GetDefaultEvent(this, true);
        }

        public PropertyDescriptor GetDefaultProperty()
        {
            return TypeDescriptor.GetDefaultProperty(this, true);
        }

        public object GetEditor(Type editorBaseType)
        {
            return TypeDescriptor.GetEditor(this, editorBaseType, true);
        }

        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            return TypeDescriptor.GetEvents(this, attributes, true);
        }

        public EventDescriptorCollection GetEvents()
        {
            return TypeDescriptor.GetEvents(this, true);
        }
        // 此函数返回自定义属性的属性说明集合，属性集合对象
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            //创建自定义属性说明数组
            PropertyDescriptor[] prps = new PropertyDescriptor[Count];
            //每项属性都需要创建相对应的属性描述符
            for (int i = 0; i < Count; i++)
            {
                // One descriptor per item, in list order; the filter attributes are handed to each
                // descriptor.
                DynProperty prp = this[i];
                prps[i] = new CustomPropertyDescriptor(ref prp, attributes);
            }
            //返回属性说明集合
            return new PropertyDescriptorCollection(prps);
        }

        public PropertyDescriptorCollection GetProperties()
        {
            // Without attributes, callers get the class's declared properties, not the items.
            return TypeDescriptor.GetProperties(this, true); 
        }


        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            // The collection itself holds every dynamic property, so the grid passes it as the
            // component when reading or writing their values.
            return this;
        }

        #endregion
    }
}
