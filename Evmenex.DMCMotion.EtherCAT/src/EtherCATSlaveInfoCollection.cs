/*
 * Holds per-device slave settings keyed by ESI file name, vendor id, product code and revision
 * number, and reads and writes them as Item elements. Lookups first resolve the device's ESI file
 * through EtherCATContext, then compare all four values in a linear scan and return the first
 * match. NewItem builds an item with the key filled in but does not store it; adding it is left to
 * Add.
 */
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Xml;
using EC = EcEniEngine.EcEsiManager;
using CT = EcCore.EcToolkits;

namespace Evmenex.DMCMotion.EtherCAT
{
    public class EtherCATSlaveInfoCollection
    {
        /// <summary>
        /// Kept in insertion order. Add does not check for an item with the same key, so GetItem
        /// returns the earliest of any duplicates.
        /// </summary>
        private List<EtherCATSlaveInfo> _Items = new List<EtherCATSlaveInfo>();

        public int Count
        {
            get
            {
                return _Items.Count;
            }
        }

        public EtherCATSlaveInfo this[int index]
        {
            get
            {
                return _Items[index];
            }
        }

        public EtherCATSlaveInfoCollection()
        {
        }

        /// <summary>
        /// 添加子项
        /// </summary>
        /// <param name="item"></param>
        public void Add(EtherCATSlaveInfo item)
        {
            _Items.Add(item);
        }
        /// <summary>
        /// 从列表中移除子项
        /// </summary>
        /// <param name="item"></param>
        public void Remove(EtherCATSlaveInfo item)
        {
            _Items.Remove(item);
        }

        /// <summary>
        /// Returns null when the device has no resolvable ESI file or when no stored item matches
        /// all four values.
        /// </summary>
        public EtherCATSlaveInfo GetItem(EC.Device device)
		{
            EC.EsiFile esi = EtherCATContext.GetDeviceEsiFile(device);
            if (esi == null) return null;

            for (int ix = 0; ix < _Items.Count; ix++)
            {
                EtherCATSlaveInfo item = _Items[ix];
                if (item.EsiFileName == esi.FileName &&
                    item.VendorId == device.VendorId && 
                    item.ProductCode == device.ProductCode &&  
                    item.RevisionNo == device.RevisionNo)
                {
                    return item;
                }
            }
            return null;
		}

        /// <summary>
        /// Same match as the Device overload, with the values taken from a configured slave.
        /// </summary>
        public EtherCATSlaveInfo GetItem(EcCore.EcSlave slave)
        {
            EC.EsiFile esi = EtherCATContext.GetDeviceEsiFile(slave);
            if (esi == null) return null;

            for (int ix = 0; ix < _Items.Count; ix++)
            {
                EtherCATSlaveInfo item = _Items[ix];
                if (item.EsiFileName == esi.FileName &&
                    item.VendorId == slave.VendorId &&
                    item.ProductCode == slave.ProductCode &&
                    item.RevisionNo == slave.RevisionNo)
                {
                    return item;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns null when no ESI file is found; the new item is not added to the collection.
        /// </summary>
        public EtherCATSlaveInfo NewItem(EC.Device device)
        {
            EC.EsiFile esi = EtherCATContext.GetDeviceEsiFile(device);
            if (esi == null) return null;

            return new EtherCATSlaveInfo
            {
                EsiFileName = esi.FileName,
                VendorId = device.VendorId,
                ProductCode = device.ProductCode,
                RevisionNo = device.RevisionNo
            };
        }

        /// <summary>
        /// Appends one item per child Item element without clearing the list first; a null node
        /// leaves the list unchanged.
        /// </summary>
        public void FromXml(XmlNode node)
        {
            if (node == null) return;

            XmlNodeList nodes = node.SelectNodes("./Item");
			for (int ix = 0; ix < nodes.Count; ix++)
			{
                EtherCATSlaveInfo item = new EtherCATSlaveInfo();
                item.FromXml(nodes[ix]);
                _Items.Add(item);
            }
        }

        /// <summary>
        /// Writes the items in list order, each into a new Item child, so a later FromXml restores
        /// the same order.
        /// </summary>
        public void ToXml(XmlNode node)
        {
            if (node == null) return;

            for (int ix = 0; ix < _Items.Count; ix++)
            {
                XmlNode node2 = node.OwnerDocument.CreateElement("Item");
                node.AppendChild(node2);
                _Items[ix].ToXml(node2);
            }
        }
    }
}
