/*
 * Builds and stores five mapping collections for an EtherCAT device: axes, digital inputs, digital
 * outputs, input registers and output registers. From first calls ClearNotLocal on all five
 * collections. It then walks the device's slaves, looks up each slave's configured info and
 * appends map items according to the slave's device type. It finishes by calling Update on every
 * collection. FromXml and ToXml read and write the same five collections under matching child node
 * names.
 */
namespace Evmenex.DMCMotion.EtherCAT.Env
{
    /// <summary>
    /// EtherCAT设备映射类
    /// </summary>
    public class EtherCATDeviceMap : EtherCATConfigSectionBase
    {
        /// <summary>
        /// Getter only: each collection is created once by its field initializer and never
        /// reassigned, so a caller holding the reference sees the entries that From rebuilds.
        /// </summary>
        public EtherCATDeviceAxisMapCollection AxisMap
        {
            get { return _AxisMap; }
        }
        /// <summary>
        /// IOInMap and IOOutMap share one collection type; only the property or field an entry sits
        /// in tells inputs from outputs.
        /// </summary>
        public EtherCATDeviceIOMapCollection IOInMap
        {
            get { return _IOInMap; }
        }
        public EtherCATDeviceIOMapCollection IOOutMap
        {
            get { return _IOOutMap; }
        }
        public EtherCATDeviceRegMapCollection RegInMap
        {
            get { return _RegInMap; }
        }
        public EtherCATDeviceRegMapCollection RegOutMap
        {
            get { return _RegOutMap; }
        }
        private EtherCATDeviceAxisMapCollection _AxisMap = new EtherCATDeviceAxisMapCollection();
        /// <summary>
        /// Unlike the register collections, the IO collections are constructed without a direction
        /// argument.
        /// </summary>
        private EtherCATDeviceIOMapCollection _IOInMap = new EtherCATDeviceIOMapCollection();
        private EtherCATDeviceIOMapCollection _IOOutMap = new EtherCATDeviceIOMapCollection();
        /// <summary>
        /// The register collections get their direction, In or Out, at construction.
        /// </summary>
        private EtherCATDeviceRegMapCollection _RegInMap = new EtherCATDeviceRegMapCollection(EtherCATDeviceRegMapTypes.In);
        private EtherCATDeviceRegMapCollection _RegOutMap = new EtherCATDeviceRegMapCollection(EtherCATDeviceRegMapTypes.Out);
        #region ===== 构造函数 =====
        /// <summary>
        /// 构造函数
        /// </summary>
        public EtherCATDeviceMap() : base()
        {
        }
        #endregion
        #region ===== 工具动作 =====
        /// <summary>
        /// 从指定的从站设备
        /// </summary>
        public void From(EcCore.EcDevice dev)
        {
            // All five collections go through ClearNotLocal before any slave is scanned, so the
            // rebuild starts from whatever that call leaves behind.
            _AxisMap.ClearNotLocal();
            _IOInMap.ClearNotLocal();
            _IOOutMap.ClearNotLocal();
            _RegInMap.ClearNotLocal();
            _RegOutMap.ClearNotLocal();
            // Entries are appended in slave order. For example, slave 0 as a servo driver with
            // AxisNum 2 and slave 1 as a step driver with AxisNum 1 give three axis entries:
            // (slave 0, 0), (slave 0, 1), (slave 1, 0).
            for (int sn = 0; sn < dev.Slaves.Count; sn++)
            {
                EcCore.EcSlave slave = dev.Slaves[sn];
                EtherCATSlaveInfo slvinfo = EtherCATContext.SlaveConfig.SlaveInfos.GetItem(slave);
                // A slave with no matching info is skipped entirely, including its register maps.
                if (slvinfo == null) continue;

                switch (slvinfo.DeviceType)
                {
                    case EtherCATDeviceTypes.ServoDriver:
                    case EtherCATDeviceTypes.StepDriver:
                    case EtherCATDeviceTypes.LocateModule:
                        //轴映射
                        for (int i = 0; i < slvinfo.AxisNum; i++)
                        {
                            // Each item comes from NewItem, is filled in, and only then is passed
                            // to Add.
                            EtherCATDeviceAxisMap amp = _AxisMap.NewItem() as EtherCATDeviceAxisMap;
                            amp.MapType = DeviceMapTypes.EtherCAT;
                            // LocateModule maps to the Locate axis type; servo and step drivers
                            // map to Driver.
                            amp.AxisType = slvinfo.DeviceType == EtherCATDeviceTypes.LocateModule ? DeviceAxisTypes.Locate : DeviceAxisTypes.Driver;
                            amp.Slave = slave;
                            // SubAddress is the zero-based axis index within this slave.
                            amp.SubAddress = i;
                            _AxisMap.Add(amp);
                        }
                        break;
                    case EtherCATDeviceTypes.IOModule:
                        //IO输入映射
                        if (slvinfo.IOInNum > 0)
                        {
                            for (int i = 0; i < slvinfo.IOInPDO.Count; i++)
                            {
                                EtherCATSlavePDOItem pi = slvinfo.IOInPDO[i];
                                EtherCATDeviceIOMap map = _IOInMap.NewItem() as EtherCATDeviceIOMap;
                                map.MapType = DeviceMapTypes.EtherCAT;
                                map.IOType = DeviceIOTypes.Digital;
                                EcCore.EcSlaveCfgVariables.Variable pv = EtherCATContext.GetDeviceVariable(slave, pi.PDOIndex, pi.PDOEntityIndex, pi.PDOEntitySubIndex);
                                map.Variable = pv;
                                map.Slave = slave;
                                // When GetDeviceVariable returns null, the map is still added with
                                // a null Variable and IONum left unset. Otherwise IONum takes the
                                // variable's Size, cast to int.
                                if (pv != null) map.IONum = (int)pv.Size;
                                _IOInMap.Add(map);
                            }
                        }
                        //IO输出映射
                        if (slvinfo.IOOutNum > 0)
                        {
                            for (int i = 0; i < slvinfo.IOOutPDO.Count; i++)
                            {
                                EtherCATSlavePDOItem pi = slvinfo.IOOutPDO[i];
                                EtherCATDeviceIOMap map = _IOOutMap.NewItem() as EtherCATDeviceIOMap;
                                map.MapType = DeviceMapTypes.EtherCAT;
                                map.IOType = DeviceIOTypes.Digital;
                                EcCore.EcSlaveCfgVariables.Variable pv = EtherCATContext.GetDeviceVariable(slave, pi.PDOIndex, pi.PDOEntityIndex, pi.PDOEntitySubIndex);
                                map.Variable = pv;
                                map.Slave = slave;
                                // Same null handling as the input side: the output map is added
                                // even without a variable.
                                if (pv != null) map.IONum = (int)pv.Size;
                                _IOOutMap.Add(map);
                            }
                        }
                        break;
                    // ADC modules get no axis or IO maps here; they only receive the register maps
                    // below.
                    case EtherCATDeviceTypes.ADCModule:
                        //模拟量采样
                        break;
                }
                //寄存器输入映射
                for (int i = 0; i < slvinfo.RegInPDO.Count; i++)
                {
                    EtherCATSlavePDOItem pi = slvinfo.RegInPDO[i];
                    EtherCATDeviceRegMap map = _RegInMap.NewItem() as EtherCATDeviceRegMap;
                    map.MapType = DeviceMapTypes.EtherCAT;
                    EcCore.EcSlaveCfgVariables.Variable pv = EtherCATContext.GetDeviceVariable(slave, pi.PDOIndex, pi.PDOEntityIndex, pi.PDOEntitySubIndex);
                    map.Variable = pv;
                    map.Slave = slave;
                    _RegInMap.Add(map);
                }
                //寄存器输出映射
                for (int i = 0; i < slvinfo.RegOutPDO.Count; i++)
                {
                    EtherCATSlavePDOItem pi = slvinfo.RegOutPDO[i];
                    EtherCATDeviceRegMap map = _RegOutMap.NewItem() as EtherCATDeviceRegMap;
                    map.MapType = DeviceMapTypes.EtherCAT;
                    EcCore.EcSlaveCfgVariables.Variable pv = EtherCATContext.GetDeviceVariable(slave, pi.PDOIndex, pi.PDOEntityIndex, pi.PDOEntitySubIndex);
                    map.Variable = pv;
                    map.Slave = slave;
                    _RegOutMap.Add(map);
                }
            }
            // Update runs once after all slaves have been added rather than after each slave.
            Update();
        }
        /// <summary>
        /// 更新内容
        /// </summary>
        public void Update()
        {
            // The collections are updated in the same order they are declared.
            _AxisMap.Update();
            _IOInMap.Update();
            _IOOutMap.Update();
            _RegInMap.Update();
            _RegOutMap.Update();
        }
        #endregion

        #region ===== 参数读写 =====
        /// <summary>
        /// 从Xml文档节内容
        /// </summary>
        internal override void FromXml(System.Xml.XmlNode node)
        {
            // Node names must match those written by ToXml for a save and load round trip to
            // restore all five collections.
            ReadXmlNodeValue(node, "AxisMap", _AxisMap);
            ReadXmlNodeValue(node, "IOInMap", _IOInMap);
            ReadXmlNodeValue(node, "IOOutMap", _IOOutMap);
            ReadXmlNodeValue(node, "RegInMap", _RegInMap);
            ReadXmlNodeValue(node, "RegOutMap", _RegOutMap);
        }
        /// <summary>
        /// 写入Xml文档节内容
        /// </summary>
        internal override void ToXml(System.Xml.XmlNode node)
        {
            WriteXmlNodeValue(node, "AxisMap", _AxisMap);
            WriteXmlNodeValue(node, "IOInMap", _IOInMap);
            WriteXmlNodeValue(node, "IOOutMap", _IOOutMap);
            WriteXmlNodeValue(node, "RegInMap", _RegInMap);
            WriteXmlNodeValue(node, "RegOutMap", _RegOutMap);
        }
        #endregion

    }
}
