/*
 * Ordered list of map entries that reads and writes itself as a sequence of Item elements.
 * Subclasses supply NewItem, which FromXml calls once per element. Each loaded entry is therefore
 * of the right type and points back to this collection.
 */
using System.Collections.Generic;
using System.Xml;

namespace Evmenex.DMCMotion.EtherCAT.Env
{
    /// <summary>
    /// 映射项集合基类
    /// </summary>
    public abstract class EtherCATDeviceMapCollectionBase : EtherCATConfigSectionBase
    {
        private List<EtherCATDeviceMapBase> _Items = new List<EtherCATDeviceMapBase>();

        public int Count
        {
            get { return _Items.Count; }
        }

        public EtherCATDeviceMapBase this[int index]
        {
            get { return _Items[index]; }
        }

        /// <summary>
        /// 新建子项(不加入集合)
        /// </summary>
        public abstract EtherCATDeviceMapBase NewItem();

        public void Add(EtherCATDeviceMapBase item)
        {
            _Items.Add(item);
        }

        public void Insert(int index, EtherCATDeviceMapBase item)
        {
            _Items.Insert(index, item);
        }

        public void AddRange(List<EtherCATDeviceMapBase> items)
        {
            _Items.AddRange(items);
        }

        public void InsertRange(int index, List<EtherCATDeviceMapBase> items)
        {
            _Items.InsertRange(index, items);
        }

        public void Remove(EtherCATDeviceMapBase item)
        {
            _Items.Remove(item);
        }

        /// <summary>
        /// 清除非本地映射项
        /// </summary>
        public void ClearNotLocal()
        {
            // Entries of every other map type, None included, are dropped.
            _Items.RemoveAll(item => item.MapType != DeviceMapTypes.Local);
        }

        /// <summary>
        /// 重新关联从站
        /// </summary>
        public virtual void Update()
        {
            // Re-links each entry's slave; the derived Update methods call this before their own
            // per-item work.
            foreach (EtherCATDeviceMapBase item in _Items)
            {
                item.UpdateSlave();
            }
        }

        internal override void FromXml(XmlNode node)
        {
            // Loading replaces the whole list, and a node with no Item children leaves it empty.
            _Items.Clear();
            foreach (XmlNode itemNode in node.SelectNodes("./Item"))
            {
                EtherCATDeviceMapBase item = NewItem();
                item.FromXml(itemNode);
                _Items.Add(item);
            }
        }

        internal override void ToXml(XmlNode node)
        {
            foreach (EtherCATDeviceMapBase item in _Items)
            {
                // One Item element per entry in list order, which is the order FromXml restores.
                XmlNode itemNode = node.OwnerDocument.CreateElement("Item");
                node.AppendChild(itemNode);
                item.ToXml(itemNode);
            }
        }
    }
}
