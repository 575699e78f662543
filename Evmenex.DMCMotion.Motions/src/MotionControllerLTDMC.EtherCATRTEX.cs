/*
 * Implements the EtherCAT and RTEX bus operations of the LTDMC controller by forwarding each call
 * to Client and turning its boolean result into Success or Error. Most methods first return
 * NoConnect when not connected, and many also return NoSupport when the matching bus feature is
 * disabled. Port numbers pass through EtherCATGetPortId or RTEXGetPortId before the cast to
 * ushort. The RTEX log methods share the node stored by RTEXStartLog, and byte buffers from the
 * controller are unpacked into the RX and TX arrays of RTEXLogDataItem.
 */
using System;
using System.Collections.Generic;
using Evmenex.DMCMotion.Motions.Properties;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// LTDMC系列控制器。
    /// <para>2016-09-06: V1.2.0: 增加csp和pp设置读取相关功能</para>
    /// <para>2016-09-09: V1.2.0: setting相关写读取禁止放循环里，否则可能出现卡的情况</para>
    /// </summary>
    public partial class MotionControllerLTDMC : MotionControllerBase
    {
        /// <summary>
        /// Passes the raw mode value through unchanged. EtherCATGetAxisRunMode reads the same
        /// client value but maps it to an enum.
        /// </summary>
        public override MotionControllerResult EtherCATGetAxisSettingControlMode(int axis, ref int mode)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            if (!EtherCATFeature.Enabled) return MotionControllerResult.NoSupport;
            bool r = Client.NMCGetAxisSettingControlMode(axis, ref mode);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult EtherCATGetAxisControlWord(int axis, ref int word)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            if (!EtherCATFeature.Enabled) return MotionControllerResult.NoSupport;
            bool r = Client.NMCGetAxisControlWord(axis, ref word);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        /// <summary>
        /// Checks only the connection before forwarding, so the result of NMCSetAxisEnable alone
        /// decides Success or Error.
        /// </summary>
        public override MotionControllerResult EtherCATSetAxisEnable(int axis, bool enable)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            bool r = Client.NMCSetAxisEnable(axis, enable);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult EtherCATGetAxisNodeAddress(int axis, ref int slaveaddr, ref int subaddr)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            if (!EtherCATFeature.Enabled) return MotionControllerResult.NoSupport;
            bool r = false;
            r = Client.NMCGetAxisNodeAddress(axis, ref slaveaddr, ref subaddr);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        /// <summary>
        /// The caller's port goes through EtherCATGetPortId and is then cast to ushort for the
        /// client.
        /// </summary>
        public override MotionControllerResult EtherCATGetTotalSlaves(int port, ref int totalslaves)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            if (!EtherCATFeature.Enabled) return MotionControllerResult.NoSupport;
            bool r = false;
            r = Client.NMCGetTotalSlaves((ushort) EtherCATGetPortId(port), ref totalslaves);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult EtherCATSetAxisRunMode(int axis, EtherCATAxisRunModes mode)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            int m = 0;
            // PP is sent as 1 and CSP as 8. Any other enum value leaves m at 0 and sends that.
            switch (mode)
            {
                case EtherCATAxisRunModes.PP:
                    m = 1;
                    break;
                case EtherCATAxisRunModes.CSP:
                    m = 8;
                    break;
            }
            bool r = Client.NMCSetAxisRunMode(axis, m);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult EtherCATGetAxisRunMode(int axis, ref EtherCATAxisRunModes mode)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            int m = 0;
            bool r = Client.NMCGetAxisSettingControlMode(axis, ref m);
            if (r)
            {
                // Reverse of the mapping in EtherCATSetAxisRunMode. Any value other than 1 or 8,
                // including 0, is reported as CSP, so an unmapped mode written by the setter reads
                // back as CSP.
                switch (m)
                {
                    case 1:
                        mode = EtherCATAxisRunModes.PP;
                        break;
                    case 8:
                        mode = EtherCATAxisRunModes.CSP;
                        break;
                    default:
                        mode = EtherCATAxisRunModes.CSP;
                        break;
                }
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        /// <summary>
        /// len and value go to the client unchanged. The RX and TX readers below use the same
        /// guards and port mapping.
        /// </summary>
        public override MotionControllerResult EtherCATWriteRXPDO(int port, int addr, int len, uint value)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            if (!EtherCATFeature.Enabled) return MotionControllerResult.NoSupport;
            bool r = false;
            r = Client.NMCWriteRXPDO((ushort) EtherCATGetPortId(port), addr, len, value);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult EtherCATReadRXPDO(int port, int addr, int len, ref uint value)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            if (!EtherCATFeature.Enabled) return MotionControllerResult.NoSupport;
            bool r = false;
            r = Client.NMCReadRXPDO((ushort) EtherCATGetPortId(port), addr, len, ref value);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult EtherCATReadTXPDO(int port, int addr, int len, ref uint value)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            if (!EtherCATFeature.Enabled) return MotionControllerResult.NoSupport;
            bool r = false;
            r = Client.NMCReadTXPDO((ushort) EtherCATGetPortId(port), addr, len, ref value);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        /// <summary>
        /// RTEX methods guard on RTEXFeature instead of EtherCATFeature and map ports through
        /// RTEXGetPortId.
        /// </summary>
        public override MotionControllerResult RTEXGetErrorCode(int port, ref int errorcode)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            if (!RTEXFeature.Enabled) return MotionControllerResult.NoSupport;
            bool r = false;
            r = Client.NMCGetErrorCode((ushort) RTEXGetPortId(port), ref errorcode);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXClearErrorCode(int port)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            if (!RTEXFeature.Enabled) return MotionControllerResult.NoSupport;
            bool r = false;
            r = Client.NMCClearErrorCode((ushort) RTEXGetPortId(port));
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        /// <summary>
        /// 扫描从站，网络连通后才能扫描，调用该函数开始后，一定要调用NMCGetConnectState函数获取连接状态才会结束。
        /// </summary>
        /// <returns></returns>
        public override MotionControllerResult RTEXScan(int port, ref ushort[] info)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            // info is passed by reference so the client can fill or replace the caller's array.
            bool r = Client.NMCStartConnect((ushort) RTEXGetPortId(port), ref info);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXGetSlaveInfo(RTEXSalveInfoTypes type, int axis, ref string info)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            bool r = false;
            // A type outside the four handled cases leaves r false and returns Error without
            // calling the client.
            switch (type)
            {
                case RTEXSalveInfoTypes.Vendor:
                    r = Client.NMCGetVendorInfo(axis, ref info);
                    break;
                case RTEXSalveInfoTypes.Type:
                    r = Client.NMCGetSlaveTypeInfo(axis, ref info);
                    break;
                case RTEXSalveInfoTypes.Name:
                    r = Client.NMCGetSlaveNameInfo(axis, ref info);
                    break;
                case RTEXSalveInfoTypes.Version:
                    r = Client.NMCGetSlaveVersionInfo(axis, ref info);
                    break;
            }
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXDownloadSettings(string data)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            bool r = false;
            // Text is stored as UTF-8 bytes, matching the decoding in RTEXUploadSettings. A null
            // data throws ArgumentNullException from GetBytes before the client is reached.
            byte[] b = System.Text.Encoding.UTF8.GetBytes(data);
            r = Client.DownloadMemFile(b, "", 201);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXUploadSettings(ref string data)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            bool r = false;
            byte[] b = null;
            r = Client.UploadMemFile(ref b, "", 201);
            if (r)
            {
                // A successful upload with no bytes yields data null rather than an empty string,
                // still with Success.
                if (b == null || b.Length <= 0)
                {
                    data = null;
                }
                else
                {
                    data = System.Text.Encoding.UTF8.GetString(b);
                }
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }


        public override MotionControllerResult RTEXWriteParamter(int axis, int index, int subindex, int data)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            bool r = false;
            // The int is reinterpreted as uint for the client. In the default unchecked context,
            // -1 is sent as 0xFFFFFFFF.
            r = Client.NMCWriteParamter(axis, index, subindex, (uint) data);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXReadParamter(int axis, int index, int subindex, ref int data)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            bool r = false;
            uint d = 0;
            r = Client.NMCReadParamter(axis, index, subindex, ref d);
            if (r)
            {
                // Reverse cast of RTEXWriteParamter: 0xFFFFFFFF comes back as -1, so a value
                // written through that method reads back unchanged.
                data = (int) d;
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXReadParamterAttr(int axis, int index, int subindex, ref uint data)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            bool r = false;
            r = Client.NMCReadParamterAttr(axis, index, subindex, ref data);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        /// <summary>
        /// Forwards the axis to NMCWriteSlaveEEPROM after the connection check. No feature flag is
        /// consulted.
        /// </summary>
        public override MotionControllerResult RTEXWriteSlaveEEPROM(int axis)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            bool r = false;
            r = Client.NMCWriteSlaveEEPROM(axis);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXSetSimulateMode(bool simulate)
        {
            // The client takes 0 for simulation and 1 otherwise. SystemFeature.SimulateMode is
            // updated only after the client accepts the change, so a failed call keeps the
            // previous flag.
            ushort mode = (ushort) (simulate ? 0 : 1);
            bool r = Client.NMCSetControllerWorkMode(mode);
            if (r)
            {
                SystemFeature.SimulateMode = simulate;
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXGetSimulateMode(ref bool simulate)
        {
            ushort mode = 0;
            bool r = Client.NMCGetControllerWorkMode(ref mode);
            if (r)
            {
                // Only mode 0 counts as simulation. Any nonzero value reads as false.
                simulate = mode == 0 ? true : false;
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXSetCycle(int port, uint time, uint cmdtime)
        {
            // Command cycle time is written before cycle time. RTEXGetCycle reads the two values
            // back in the same order.
            Client.NMCSetCmdCycleTime((ushort) RTEXGetPortId(port), cmdtime);
            Client.NMCSetCycleTime((ushort) RTEXGetPortId(port), time);
            return MotionControllerResult.Success;
        }

        public override MotionControllerResult RTEXGetCycle(int port, ref uint time, ref uint cmdtime)
        {
            Client.NMCGetCmdCycleTime((ushort) RTEXGetPortId(port), ref cmdtime);
            Client.NMCGetCycleTime((ushort) RTEXGetPortId(port), ref time);
            return MotionControllerResult.Success;
        }

        /// <summary>
        /// 开始监控模式，指定字节
        /// <para>调用NMCStartLog(port,node,1)，然后每一个2ms调用NMCGetLog()，就可以读到指定node字节的数据，然后画成图表可以监控数据跳变，可以分析从站影响运动原因或主站下发脉冲出现了问题（比如位置跳变导致报警）</para>
        /// </summary>
        public override MotionControllerResult RTEXStartLog(int port, ushort node)
        {
            // Remembers the node only once the client starts logging, because RTEXStopLog sends
            // that same node with false. Call this before RTEXStopLog.
            bool r = Client.NMCStartLog((ushort) RTEXGetPortId(port), node, true);
            if (r)
            {
                _RTEXStartLogNode = node;
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXStopLog(int port)
        {
            // Stopping reuses NMCStartLog with false and the node from the last successful
            // RTEXStartLog, not a node given by the caller.
            bool r = Client.NMCStartLog((ushort) RTEXGetPortId(port), _RTEXStartLogNode, false);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXGetLog(int port, ushort node, ref RTEXLogDataItem data)
        {
            // The client fills eight 32-bit words: words 0 to 3 become the 16 RX bytes and words 4
            // to 7 the 16 TX bytes, each word split low byte first. For example, d[0] = 0x44332211
            // gives RX[0..3] = 0x11, 0x22, 0x33, 0x44. RX and TX must each hold at least 16 bytes.
            uint[] d = new uint[8];
            bool r = Client.NMCGetLog((ushort) RTEXGetPortId(port), node, d);
            if (r)
            {
                data = new RTEXLogDataItem();
                for (int i = 0; i < 4; i++)
                {
                    uint v = d[i];
                    for (int j = 0; j < 4; j++)
                    {
                        data.RX[i*4 + j] = (byte) (v >> (j*8));
                    }
                }
                for (int i = 0; i < 4; i++)
                {
                    uint v = d[4 + i];
                    for (int j = 0; j < 4; j++)
                    {
                        data.TX[i*4 + j] = (byte) (v >> (j*8));
                    }
                }
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXConfigAutoLog(bool enable, bool tx, ushort byteindex, ushort mask,
            ushort condition, ushort counter)
        {
            // tx selects the direction as 1 for TX and 0 for RX. The other arguments go to the
            // client unchanged.
            bool r = Client.NMCConfigAutoLog(enable, (ushort) (tx ? 1 : 0), byteindex, mask, condition, counter);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXUploadLog(ref RTEXLogDataCollection data)
        {
            if (!IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }
            bool r = false;
            byte[] b = null;
            // The uploaded buffer holds 36-byte records. In each record, bytes 0 to 3 are skipped,
            // bytes 4 to 19 fill RX and bytes 20 to 35 fill TX.
            r = Client.UploadMemFile(ref b, "", 150);
            if (r)
            {
                if (b != null && b.Length > 0)
                {
                    data = new RTEXLogDataCollection();
                    // Integer division drops a trailing partial record: an 80-byte buffer gives 2
                    // records and ignores the last 8 bytes. An empty or null buffer leaves data as
                    // passed in and still returns Success.
                    int c = b.Length/36;
                    for (int i = 0; i < c; i++)
                    {
                        RTEXLogDataItem a = new RTEXLogDataItem();
                        for (int j = 0; j < 16; j++)
                        {
                            a.RX[j] = b[i*36 + 4 + j];
                        }
                        for (int j = 0; j < 16; j++)
                        {
                            a.TX[j] = b[i*36 + 20 + j];
                        }
                        data.Add(a);
                    }
                }
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXGetLogState(int port, ref bool run)
        {
            uint s = 0;
            bool r = Client.NMCGetLogState((ushort) RTEXGetPortId(port), ref s);
            if (r)
            {
                // Any nonzero state counts as running.
                run = s != 0;
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult RTEXDriverReset(int axis)
        {
            // The axis is narrowed to ushort. In the default unchecked context a negative axis
            // wraps, so -1 becomes 65535.
            bool r = Client.NMCDriverReset((ushort) axis);
            if (r)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        #region ErrorCode

        /// <summary>
        /// Controller error codes and bus error codes come from two separate files, named by this
        /// property and by BusErrorCodeFileName.
        /// </summary>
        protected override string ErrorCodeFileName
        {
            get { return "ErrorCode_LTDMC.xml"; }
        }

        protected override string BusErrorCodeFileName
        {
            get { return "ErrorCode_LTDMC_NMC.xml"; }
        }

        public override string BusGetErrorCodeDescription(int code)
        {
            // Every bus code from 12288 to 16383 shares the single description looked up for
            // 12288, so 13000 returns that text. Codes below 12288 or above 16383 are looked up as
            // they are.
            if (code >= 12288 && code <= 16383)
            {
                return base.BusGetErrorCodeDescription(12288);
            }
            else
            {
                return base.BusGetErrorCodeDescription(code);
            }
        }

        #endregion

        #region Tools

        /// <summary>
        /// Hides the base ToAxisIndex with a plain ushort cast, so indices are used as given with
        /// no offset. Because it uses new rather than override, code in the base class still calls
        /// the base version.
        /// </summary>
        protected new ushort ToAxisIndex(int index)
        {
            return (ushort) (index);
        }

        /// <summary>
        /// A null array throws NullReferenceException at index.Length. The result has one element
        /// per input, in the same order.
        /// </summary>
        protected ushort[] ToAxisIndex(int[] index)
        {
            ushort[] i = new ushort[index.Length];
            for (int j = 0; j < index.Length; j++)
            {
                i[j] = ToAxisIndex(index[j]);
            }
            return i;
        }

        protected ushort[] ToAxisIndex(List<int> index)
        {
            // Copies the list to an array first, so later changes to the list do not affect the
            // returned indices.
            return ToAxisIndex(index.ToArray());
        }

        #endregion
    }
}
