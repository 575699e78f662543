/*
 * Keeps the shared EtherCAT configuration state in static members: the engine instance, its first
 * master device, the tool configuration, lazily loaded slave model data, the motion controller and
 * the open configuration window. InitAppInstance must run first, because until then Device is null
 * and the address, map and ESI lookups return early with nothing. The helpers edit or query only
 * the first device. The internal On methods raise the reset and output events with Motion as
 * sender, and OnSlaveChanged raises SlaveChanged with Device as sender.
 */
using System;
using System.IO;
using System.Windows.Forms;
using EcCore;
using EcEniEngine;
using Evmenex.DMCMotion.EtherCAT.Env;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.EtherCAT
{
    /// <summary>
    /// EtherCAT配置上下文: 控制卡、配置引擎实例、工具配置及事件
    /// </summary>
    public static class EtherCATContext
    {
        /// <summary>
        /// 输出信息事件参数
        /// </summary>
        public class OutputEventArgs : EventArgs
        {
            /// <summary>
            /// Handlers of MessageOutput and ErrorOutput get this object through a plain EventArgs
            /// parameter and must cast it to read the text.
            /// </summary>
            public string Message { get; private set; }

            public OutputEventArgs(string message)
            {
                Message = message;
            }
        }

        /// <summary>
        /// 请求热复位控制卡
        /// </summary>
        public static event EventHandler SystemReset;

        /// <summary>
        /// 请求原始复位控制卡
        /// </summary>
        public static event EventHandler OriginalReset;

        /// <summary>
        /// 信息输出
        /// </summary>
        public static event EventHandler MessageOutput;

        /// <summary>
        /// 错误输出
        /// </summary>
        public static event EventHandler ErrorOutput;

        /// <summary>
        /// 从站变化(添加、插入、删除、扫描)
        /// </summary>
        public static event EventHandler SlaveChanged;

        /// <summary>
        /// Created once when the type loads, and Config returns this same instance; no shown code
        /// replaces it, so UpdateDefault changes what every holder of Config sees.
        /// </summary>
        private static EtherCATConfig _Config = new EtherCATConfig();
        private static EtherCATSlaveConfig _SlaveConfig = null;

        /// <summary>
        /// 运动控制对象
        /// </summary>
        public static MotionControllerBase Motion { get; set; }

        /// <summary>
        /// 配置引擎实例, created by InitAppInstance
        /// </summary>
        public static EcAppInstance AppInstance { get; private set; }

        /// <summary>
        /// 当前设备(第一个主站)
        /// </summary>
        public static EcDevice Device
        {
            get
            {
                // Null when InitAppInstance has not run or no master was added; otherwise the
                // first master, so every helper below works on that one device.
                if (AppInstance == null || AppInstance.Configuration.Devices.Count <= 0)
                {
                    return null;
                }
                return AppInstance.Configuration.Devices[0];
            }
        }

        /// <summary>
        /// 工具配置(周期、映射)
        /// </summary>
        public static EtherCATConfig Config
        {
            get { return _Config; }
        }

        /// <summary>
        /// 从站型号信息
        /// </summary>
        public static EtherCATSlaveConfig SlaveConfig
        {
            get
            {
                // The first access creates the object and calls Load; later accesses return the
                // same object without loading again.
                if (_SlaveConfig == null)
                {
                    _SlaveConfig = new EtherCATSlaveConfig();
                    _SlaveConfig.Load();
                }
                return _SlaveConfig;
            }
        }

        /// <summary>
        /// 当前打开的配置窗口
        /// </summary>
        public static EtherCATConfigForm ConfigForm { get; internal set; }

        /// <summary>
        /// Creates the engine instance once, with its ESI library in EtherCAT\ESI beside the
        /// program, and adds a default master when there is none.
        /// </summary>
        public static void InitAppInstance()
        {
            // Only the first call builds the instance, and CreateDirectory does nothing when the
            // folder already exists, so repeated calls do not fail here.
            if (AppInstance == null)
            {
                string folder = Path.Combine(Application.StartupPath, "EtherCAT");
                Directory.CreateDirectory(folder);
                AppInstance = new EcAppInstance(Path.Combine(folder, "ESI"));
            }

            EcConfiguration cfg = AppInstance.Configuration;
            // A default master is added only when the configuration has no devices and at least
            // one master description exists; it uses the first description and its text as name,
            // so a later call adds nothing more.
            if (cfg.Devices.Count <= 0 && AppInstance.EmiManager.Emis.Count > 0)
            {
                EcEmi emi = AppInstance.EmiManager.Emis[0];
                EcDevice dev = cfg.CreateDevice(emi);
                dev.Name = emi.Description;
                cfg.AddDevice(dev);
            }
        }

        /// <summary>
        /// 按总线顺序重新分配从站地址(1001起)
        /// </summary>
        public static void UpdateAddress()
        {
            EcDevice dev = Device;
            if (dev == null)
            {
                return;
            }

            // Overwrites existing addresses in list order: the first slave gets 1001 and the third
            // gets 1003.
            for (int i = 0; i < dev.Slaves.Count; i++)
            {
                dev.Slaves[i].Address = 1001 + i;
            }
        }

        /// <summary>
        /// 总线变化后重建默认映射
        /// </summary>
        public static void UpdateDefault()
        {
            EcDevice dev = Device;
            if (dev == null)
            {
                return;
            }

            // Rebuilds the default mapping in the shared config from the current device; with no
            // device the old mapping stays as it was.
            _Config.DeviceMap.From(dev);
        }

        /// <summary>
        /// 激发SlaveChanged
        /// </summary>
        public static void OnSlaveChanged()
        {
            // The sender is Device, which is null when no master exists.
            SlaveChanged?.Invoke(Device, EventArgs.Empty);
        }

        /// <summary>
        /// ESI file that holds the given library device, or null.
        /// </summary>
        public static EcEsiManager.EsiFile GetDeviceEsiFile(EcEsiManager.Device device)
        {
            if (AppInstance == null || device == null)
            {
                return null;
            }

            EcEsiManager esiMgr = AppInstance.EsiManager;
            // Searches only the files of the same vendor and returns the first file that lists a
            // device with equal product code and revision, so a different revision gives null.
            foreach (EcEsiManager.EsiFile ef in esiMgr.GetEsiFilesByVendorId(device.VendorId))
            {
                foreach (EcEsiManager.Device d in esiMgr.GetDevicesByEsiFile(ef.Id))
                {
                    if (d.ProductCode == device.ProductCode && d.RevisionNo == device.RevisionNo)
                    {
                        return ef;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// ESI file the slave was created from, or null for an unknown slave.
        /// </summary>
        public static EcEsiManager.EsiFile GetDeviceEsiFile(EcSlave slave)
        {
            if (AppInstance == null || slave == null || slave.EsiFileName == null)
            {
                return null;
            }

            foreach (EcEsiManager.EsiFile ef in AppInstance.EsiManager.GetEsiFilesByVendorId(slave.VendorId))
            {
                // Matches by file name, ignoring case, among that vendor's files only, so a file
                // name found under another vendor id still gives null.
                if (string.Equals(ef.FileName, slave.EsiFileName, StringComparison.OrdinalIgnoreCase))
                {
                    return ef;
                }
            }
            return null;
        }

        /// <summary>
        /// The slave's process variable for a PDO entry, skipping alignment entries; null if none.
        /// </summary>
        public static EcSlaveCfgVariables.Variable GetDeviceVariable(EcSlave slave, uint pdoIdx, uint entryIdx, uint subIdx)
        {
            if (slave == null)
            {
                return null;
            }

            foreach (EcSlaveCfgVariables.Variable var in slave.VariablesData.Variables)
            {
                // Alignment entries are passed over so that padding never matches; the first
                // variable equal on PDO index, entry index and subindex is returned.
                if (var != null && var.IsAlignmentEntry == true) continue;

                if (var.PdoIndex == pdoIdx && var.PdoEntryIndex == entryIdx && var.PdoEntrySubIndex == subIdx)
                {
                    return var;
                }
            }
            return null;
        }

        internal static void OnSystemReset()
        {
            // Motion is the sender here and in the output raisers below, and it is null while no
            // controller has been assigned.
            SystemReset?.Invoke(Motion, EventArgs.Empty);
        }

        internal static void OnOriginalReset()
        {
            OriginalReset?.Invoke(Motion, EventArgs.Empty);
        }

        internal static void OnMessageOutput(string msg)
        {
            MessageOutput?.Invoke(Motion, new OutputEventArgs(msg));
        }

        internal static void OnErrorOutput(string msg)
        {
            ErrorOutput?.Invoke(Motion, new OutputEventArgs(msg));
        }
    }
}
