/*
 * Wraps the LTDMC card's bus functions. Most methods check the connection and which bus feature
 * (EtherCAT, RTEX or CANOpen) is enabled, call one or a few Client methods, and turn the client's
 * boolean into a MotionControllerResult. Trace upload combines the stored trace settings
 * (_TraceFileAxisNum, _TraceFileSource, _TraceIntervalus) with the bus cycle time, then splits one
 * raw uploaded byte buffer into per-axis time series. The CAN IO array methods split caller bool
 * arrays into 32-bit ports through UIntToBoolArray and BoolArrayToUInt. ENI text, settings and
 * scan data move through UploadMemFile and DownloadMemFile, with one third-argument number shared
 * by each upload/download pair.
 */
using System;
using System.Collections.Generic;
using System.Text;

using DY.Core;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// MotionControllerLTDMC
    /// </summary>
    public partial class MotionControllerLTDMC : MotionControllerBase
    {
        #region [ Public Functions ]
        /// <summary>
        /// 从控制卡中读取文件
        /// </summary>
        /// <param name="axisnum">要上传文件的轴数量</param>
        /// <param name="datas">数据集</param>
        /// <returns></returns>
        public override MotionControllerResult TraceFileUpload(int axisnum, List<TraceFileDataCollection> datas)
        {
            // The connection is checked before the trace feature, so a disconnected card returns
            // NoConnect even when tracing is unsupported.
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            bool result = false;
            #region [ Get params ]
            if (!TraceFeature.Enabled)
            {
                return MotionControllerResult.NoSupport;
            }
            else
            {
                // A positive axisnum replaces the stored axis count. Zero or a negative value
                // reuses the count kept in _TraceFileAxisNum from an earlier call.
                if (axisnum > 0)
                {
                    _TraceFileAxisNum = axisnum;
                }
                // With no axes to trace, the caller's list is emptied and the call succeeds
                // without touching the card.
                if (_TraceFileAxisNum <= 0)
                {
                    datas.Clear();
                    return MotionControllerResult.Success;
                }
            }

            // Sample interval in microseconds. It starts at 500, becomes 250 when neither EtherCAT
            // nor RTEX is enabled, and is replaced by _TraceIntervalus whenever that field is
            // positive.
            double intervalus = 500;
            #region [ EtherCAT ]
            // EtherCAT takes precedence over RTEX. A successful cycle-time read is stored in
            // _TraceIntervalus so it outlives this call; a failed read leaves the field as it was,
            // and the 500 default applies unless the field already held a positive value.
            if (EtherCATFeature.Enabled)
            {
                int us = 0;
                MotionControllerResult res = EtherCATGetCycleTime(ref us);
                if (res == MotionControllerResult.Success)
                    _TraceIntervalus = us;
            }
            #endregion
            #region [ RTEX ]
            else if (RTEXFeature.Enabled)
            {
                uint ts = ((uint)0);
                uint eid = ((uint)0);
                // The cycle is read with first argument 0. Only ts is used afterwards; eid is
                // discarded.
                MotionControllerResult res = RTEXGetCycle(0, ref ts, ref eid);
                if (res == MotionControllerResult.Success)
                    _TraceIntervalus = ts;
            }
            #endregion
            else
            {
                // _TraceIntervalus is a field, so a positive value stored by an earlier EtherCAT
                // or RTEX read still overrides this 250 default at the check just below.
                intervalus = 250;
            }
            if (_TraceIntervalus > 0)
                intervalus = _TraceIntervalus;
            #endregion
            //调用API接口上传文件
            byte[] data = null;
            // The upload runs only after the interval is settled. On failure the caller's list is
            // left untouched and Error is returned.
            result = Client.UploadMemFile(ref data, "", 100);
            if (result)
            {
                // One collection is added per axis, in axis order, so datas[j] always receives the
                // j-th block of every sample line.
                datas.Clear();
                for (int i = 0; i < _TraceFileAxisNum; i++)
                {
                    datas.Add(new TraceFileDataCollection());
                }

                int unitbytes = 0;
                int headerByte = 0;
                // Each axis takes 8 bytes per line for a single source (a position float and a
                // velocity float) and 16 bytes when both command and encoder data are recorded.
                if (_TraceFileSource == TraceFileSources.Cmd || _TraceFileSource == TraceFileSources.Enc)
                {
                    headerByte = 8;
                }
                else if (_TraceFileSource == TraceFileSources.Both)
                {
                    headerByte = 16;
                }

                // Bytes per sample line. For example, 3 axes recording Both give 3 * 16 = 48
                // bytes.
                unitbytes = _TraceFileAxisNum * headerByte;

                // Integer division drops a trailing partial line. A 100-byte buffer at 48 bytes
                // per line yields 2 lines, and the last 4 bytes are ignored.
                int linesnum = data.Length / unitbytes;

                // These four-byte scratch buffers are reused for every field of every line. Each
                // value is copied out first, so DataConvertor.BytesToFloat sees exactly one
                // float's bytes at a time.
                byte[] cmdPbytes = new byte[4];
                byte[] cmdVbytes = new byte[4];
                byte[] encPbytes = new byte[4];
                byte[] encVbytes = new byte[4];

                for (int i = 0; i < linesnum; i++)
                {
                    double time = (i * intervalus / 1000000);//时间单位s
                    // Offset of this line in the buffer. Within the line, axis j starts at j *
                    // headerByte.
                    int index = i * unitbytes;
                    for (int j = 0; j < _TraceFileAxisNum; j++)
                    {
                        int linebase = index + j * headerByte;

                        // Cmd layout: command position at offset 0 and command velocity at offset
                        // 4. The item's encoder fields are set to 0.
                        if (_TraceFileSource == TraceFileSources.Cmd)
                        {
                            Array.Copy(data, linebase, cmdPbytes, 0, cmdPbytes.Length);
                            Array.Copy(data, linebase + 4, cmdVbytes, 0, cmdVbytes.Length);
                            float cmdp = 0, cmdv = 0;
                            cmdp = DataConvertor.BytesToFloat(cmdPbytes);
                            cmdv = DataConvertor.BytesToFloat(cmdVbytes);
                            // NaN readings are replaced by 0, so these fields never reach the
                            // collection as NaN.
                            if (float.IsNaN(cmdp))
                                cmdp = 0;
                            if (float.IsNaN(cmdv))
                                cmdv = 0;
                            datas[j].Add(new TraceFileDataItem(time, cmdp, cmdv, 0, 0));
                        }
                        else if (_TraceFileSource == TraceFileSources.Enc)
                        {
                            // Enc uses the same offsets as Cmd, but the values fill the encoder
                            // slots and the command slots are 0.
                            Array.Copy(data, linebase, encPbytes, 0, encPbytes.Length);
                            Array.Copy(data, linebase + 4, encVbytes, 0, encVbytes.Length);
                            float encp = 0, encv = 0;
                            encp = DataConvertor.BytesToFloat(encPbytes);
                            encv = DataConvertor.BytesToFloat(encVbytes);
                            if (float.IsNaN(encp))
                                encp = 0;
                            if (float.IsNaN(encv))
                                encv = 0;
                            datas[j].Add(new TraceFileDataItem(time, 0, 0, encp, encv));
                        }
                        else if (_TraceFileSource == TraceFileSources.Both)
                        {
                            // Both layout: command position, command velocity, encoder position
                            // and encoder velocity at offsets 0, 4, 8 and 12 of the axis block.
                            Array.Copy(data, linebase, cmdPbytes, 0, cmdPbytes.Length);
                            Array.Copy(data, linebase + 4, cmdVbytes, 0, cmdVbytes.Length);
                            Array.Copy(data, linebase + 8, encPbytes, 0, encPbytes.Length);
                            Array.Copy(data, linebase + 12, encVbytes, 0, encVbytes.Length);
                            float cmdp = 0, cmdv = 0;
                            float encp = 0, encv = 0;
                            cmdp = DataConvertor.BytesToFloat(cmdPbytes);
                            cmdv = DataConvertor.BytesToFloat(cmdVbytes);
                            encp = DataConvertor.BytesToFloat(encPbytes);
                            encv = DataConvertor.BytesToFloat(encVbytes);
                            // Each of the four values is checked on its own, so one NaN field
                            // becomes 0 without changing the others.
                            if (float.IsNaN(cmdp))
                                cmdp = 0;
                            if (float.IsNaN(cmdv))
                                cmdv = 0;
                            if (float.IsNaN(encp))
                                encp = 0;
                            if (float.IsNaN(encv))
                                encv = 0;
                            datas[j].Add(new TraceFileDataItem(time, cmdp, cmdv, encp, encv));
                        }
                    }


                }

                // Success is returned even when the buffer held fewer bytes than one line; the
                // per-axis collections then stay empty.
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        /// <summary>
        /// 设置CAN工作状态
        /// </summary>
        /// <param name="nodenum"></param>
        /// <param name="state"></param>
        /// <param name="rate"></param>
        /// <returns></returns>
        public override MotionControllerResult CANSetState(int nodenum, CANStates state, CANBaudRates rate)
        {
            bool result = false;
            // Baud rates map to indices 0 (1000K) through 5 (100K). A rate not listed in the
            // switch keeps index 0, the same as R1000K.
            ushort rateIndex = 0;
            switch (rate)
            {
                case CANBaudRates.R1000K:
                    rateIndex = 0;
                    break;
                case CANBaudRates.R800K:
                    rateIndex = 1;
                    break;
                case CANBaudRates.R500K:
                    rateIndex = 2;
                    break;
                case CANBaudRates.R250K:
                    rateIndex = 3;
                    break;
                case CANBaudRates.R125K:
                    rateIndex = 4;
                    break;
                case CANBaudRates.R100K:
                    rateIndex = 5;
                    break;
            }
            // Only Connect sends 1; Disconnect and every other state send 0.
            ushort stateIndex = (ushort)(state == CANStates.Connect ? 1 : 0);
            // The node number is cast to ushort, which in an unchecked context wraps values
            // outside 0-65535.
            result = Client.SetCanState((ushort)nodenum, stateIndex, rateIndex);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        /// <summary>
        /// 获取CAN工作状态
        /// </summary>
        /// <param name="nodenum"></param>
        /// <param name="state"></param>
        /// <returns></returns>
        public override MotionControllerResult CANGetState(ref int nodenum, ref CANStates state)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            bool result = false;
            ushort nodeIndex = 0;
            ushort stateIndex = 0;
            // The client fills a node number and a state code. Codes 0, 1 and 2 map to Disconnect,
            // Connect and Error.
            result = Client.GetCanState(ref nodeIndex, ref stateIndex);
            if (result)
            {
                nodenum = nodeIndex;
                // Any other code leaves state as the caller passed it, and the method still
                // returns Success.
                switch (stateIndex)
                {
                    case 0:
                        state = CANStates.Disconnect;
                        break;
                    case 1:
                        state = CANStates.Connect;
                        break;
                    case 2:
                        state = CANStates.Error;
                        break;
                }
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        /// <summary>
        /// 读取CAN从站IO信号输入口
        /// </summary>
        /// <param name="nodeid">CAN节点sn</param>
        /// <param name="io">IO信号输入口编号</param>
        /// <param name="status">IO信号状态</param>
        /// <returns></returns>
        public override MotionControllerResult CANReadIOIn(int nodeid, int io, ref bool status)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            bool result = false;
            // The single-bit read passes nodeid and io straight to the client, which writes status
            // through ref.
            result = Client.NMCReadIOIn(nodeid, io, ref status);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        /// <summary>
        /// 读取CAN从站IO信号输入口
        /// </summary>
        /// <param name="nodeid">CAN节点sn</param>
        /// <param name="status">IO信号状态</param>
        /// <returns></returns>
        public override MotionControllerResult CANReadIOIn(int nodeid, bool[] status)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            bool result = false;
            int value = 0;
            // Arrays of up to 32 entries, an empty one included, take one read of port 0 and are
            // filled directly by UIntToBoolArray.
            if (status.Length <= 32)
            {
                result = Client.NMCReadIOIn(nodeid, 0, ref value);
                if (result)
                {
                    UIntToBoolArray((uint)value, status);
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            // Longer arrays are read in 32-bit ports. For example, 70 entries give portnum 2
            // (entries 0-63 from ports 0 and 1) and rest 6 (entries 64-69 from port 2).
            int portnum = status.Length / 32;
            for (int port = 0; port < portnum; port++)
            {
                value = 0;
                result = Client.NMCReadIOIn(nodeid, port, ref value);
                // A failing port stops the method with Error. Entries already filled from earlier
                // ports keep their new values.
                if (!result)
                    return MotionControllerResult.Error;
                // Each port is unpacked into a fresh 32-entry buffer and copied into its slice of
                // status, so port p lands at indices p*32 to p*32+31.
                bool[] bits = new bool[32];
                UIntToBoolArray((uint)value, bits);
                for (int i = 0; i < 32; i++)
                {
                    status[port * 32 + i] = bits[i];
                }
            }
            // The remainder is read from the next port number, portnum, and unpacked into a buffer
            // sized to rest, so only the leftover entries of status are written.
            int rest = status.Length % 32;
            if (rest > 0)
            {
                value = 0;
                result = Client.NMCReadIOIn(nodeid, portnum, ref value);
                if (!result)
                    return MotionControllerResult.Error;
                bool[] bits = new bool[rest];
                UIntToBoolArray((uint)value, bits);
                for (int i = 0; i < rest; i++)
                {
                    status[portnum * 32 + i] = bits[i];
                }
            }
            return MotionControllerResult.Success;
        }
        /// <summary>
        /// 读取CAN从站IO信号输出口
        /// </summary>
        /// <param name="nodeid">CAN节点sn</param>
        /// <param name="io">IO信号输出口编号</param>
        /// <param name="status">IO信号状态</param>
        /// <returns></returns>
        public override MotionControllerResult CANReadIOOut(int nodeid, int io, ref bool status)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            bool result = false;
            // Same single-bit pattern as CANReadIOIn, applied to the output side.
            result = Client.NMCReadIOOut(nodeid, io, ref status);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        /// <summary>
        /// 读取CAN从站IO信号输出口
        /// </summary>
        /// <param name="nodeid">CAN节点sn</param>
        /// <param name="status">IO信号状态</param>
        /// <returns></returns>
        public override MotionControllerResult CANReadIOOut(int nodeid, bool[] status)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            bool result = false;
            int value = 0;
            // Same port splitting as the array form of CANReadIOIn: up to 32 entries use one read
            // of port 0, and longer arrays read whole 32-bit ports and then a partial port for the
            // remainder.
            if (status.Length <= 32)
            {
                result = Client.NMCReadIOOut(nodeid, 0, ref value);
                if (result)
                {
                    UIntToBoolArray((uint)value, status);
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            int portnum = status.Length / 32;
            for (int port = 0; port < portnum; port++)
            {
                value = 0;
                result = Client.NMCReadIOOut(nodeid, port, ref value);
                // An error on any port returns at once, leaving earlier slices of status already
                // updated.
                if (!result)
                    return MotionControllerResult.Error;
                bool[] bits = new bool[32];
                UIntToBoolArray((uint)value, bits);
                for (int i = 0; i < 32; i++)
                {
                    status[port * 32 + i] = bits[i];
                }
            }
            int rest = status.Length % 32;
            if (rest > 0)
            {
                value = 0;
                result = Client.NMCReadIOOut(nodeid, portnum, ref value);
                if (!result)
                    return MotionControllerResult.Error;
                bool[] bits = new bool[rest];
                UIntToBoolArray((uint)value, bits);
                for (int i = 0; i < rest; i++)
                {
                    status[portnum * 32 + i] = bits[i];
                }
            }
            return MotionControllerResult.Success;
        }
        /// <summary>
        /// Writes one output bit by passing nodeid, io and status straight to NMCWriteIOOut; no
        /// connection check runs first.
        /// </summary>
        public override MotionControllerResult CANWriteIOOut(int nodeid, int io, bool status)
        {
            bool result = false;
            result = Client.NMCWriteIOOut(nodeid, io, status);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        /// <summary>
        /// 写CAN从站IO信号输出口
        /// </summary>
        /// <param name="nodeid">CAN节点sn</param>
        /// <param name="status">IO信号状态</param>
        /// <returns></returns>
        public override MotionControllerResult CANWriteIOOut(int nodeid, bool[] status)
        {
            bool result = false;
            uint value = 0;
            // Up to 32 entries are packed by BoolArrayToUInt into one word, which is written to
            // port 0 as an int.
            if (status.Length <= 32)
            {
                BoolArrayToUInt(status, ref value);
                result = Client.NMCWriteIOOut(nodeid, 0, (int)value);
                if (result)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            // Longer arrays are written port by port: entries p*32 to p*32+31 are copied into a
            // 32-entry buffer, packed and written to port p. With 40 entries, port 0 gets entries
            // 0-31 and port 1 gets entries 32-39 through the remainder step.
            int portnum = status.Length / 32;
            for (int port = 0; port < portnum; port++)
            {
                bool[] bits = new bool[32];
                for (int i = 0; i < bits.Length; i++)
                {
                    bits[i] = status[port * 32 + i];
                }
                BoolArrayToUInt(bits, ref value);
                result = Client.NMCWriteIOOut(nodeid, port, (int)value);
                // A failed write returns Error at once; ports written before it keep their new
                // outputs on the card.
                if (!result)
                    return MotionControllerResult.Error;
            }
            int rest = status.Length % 32;
            if (rest > 0)
            {
                // The leftover entries are copied into a buffer sized to rest, then packed and
                // written to port number portnum.
                bool[] bits = new bool[rest];
                for (int i = 0; i < bits.Length; i++)
                {
                    bits[i] = status[portnum * 32 + i];
                }
                // value is cleared before the remainder is packed into it.
                value = 0;
                BoolArrayToUInt(bits, ref value);
                result = Client.NMCWriteIOOut(nodeid, portnum, (int)value);
                if (!result)
                    return MotionControllerResult.Error;
            }
            return MotionControllerResult.Success;
        }
        public override MotionControllerResult CANGetErrorCode(ref int errcode)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            bool result = false;
            ushort code = 0;
            // The ushort code is copied into errcode only after a successful read; on failure
            // errcode keeps its previous value.
            result = Client.GetCanErrCode(ref code);
            if (result)
            {
                errcode = code;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult CANSetADMode(int nodeid, int channel, ADModes mode)
        {
            bool result = false;
            ushort modeIndex = 0;
            // Voltage sends 0 and Current sends 1; any other mode keeps 0.
            switch (mode)
            {
                case ADModes.Voltage:
                    modeIndex = 0;
                    break;
                case ADModes.Current:
                    modeIndex = 1;
                    break;
            }
            // Node and channel are cast to ushort for the client call; no connection check runs
            // first.
            result = Client.NMCSetADMode((ushort)nodeid, (ushort)channel, modeIndex);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult CANGetADMode(int nodeid, int channel, ref ADModes mode)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            bool result = false;
            ushort modeIndex = 0;
            result = Client.NMCGetADMode((ushort)nodeid, (ushort)channel, ref modeIndex);
            if (result)
            {
                // Codes 0 and 1 map back to Voltage and Current. Other codes leave mode unchanged,
                // but the method still returns Success.
                switch (modeIndex)
                {
                    case 0:
                        mode = ADModes.Voltage;
                        break;
                    case 1:
                        mode = ADModes.Current;
                        break;
                }
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult CANSaveADMode(int nodeid)
        {
            bool result = false;
            // Calls NMCWriteToFlash with a first argument of 0 and the node id cast to ushort.
            // There is no connection check, and no AD mode value is passed.
            result = Client.NMCWriteToFlash(0, (ushort)nodeid);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult CANGetADInput(int nodeid, int channel, ref double value)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            bool result = false;
            // value is passed by ref straight to the client, so whatever the client assigns
            // reaches the caller even when the call fails.
            result = Client.NMCGetADInput((ushort)nodeid, (ushort)channel, ref value);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult CANGetDAOutput(int nodeid, int channel, ref double value)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            bool result = false;
            // Same ref pass-through as CANGetADInput, for the analog output side.
            result = Client.NMCGetDAOutput((ushort)nodeid, (ushort)channel, ref value);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult CANSetDAOutput(int nodeid, int channel, double value)
        {
            bool result = false;
            // The double value passes through unchanged; node and channel are cast to ushort.
            result = Client.NMCSetDAOutput((ushort)nodeid, (ushort)channel, value);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        public override MotionControllerResult BusGetAxisNum(ref int num)
        {
            // The axis count comes from the client only when EtherCAT, CANOpen or RTEX is enabled.
            // Otherwise num is set to 0 and NoSupport is returned.
            if (EtherCATFeature.Enabled || CANOpenFeature.Enabled || RTEXFeature.Enabled)
            { 
                bool result = false;
                result = Client.NMCGetTotalAxisNum(ref num);
                if (result)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            else
            {
                num = 0;
                return MotionControllerResult.NoSupport;
            }
        }

        public override MotionControllerResult BusGetIONum(ref int innum, ref int outnum)
        {
            // Same feature gate as BusGetAxisNum. Without any of the three buses, both counts are
            // set to 0.
            if (EtherCATFeature.Enabled || CANOpenFeature.Enabled || RTEXFeature.Enabled)
            {
                bool result = false;
                result = Client.NMCGetTotalIONum(ref innum, ref outnum);
                if (result)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            else
            {
                innum = 0;
                outnum = 0;
                return MotionControllerResult.NoSupport;
            }
        }

        public override MotionControllerResult BusGetADCNum(ref int innum, ref int outnum)
        {
            // Always returns NoSupport; innum and outnum are left as passed.
            return MotionControllerResult.NoSupport;
        }

        public override MotionControllerResult BusGetAxisErrorCode(int axis,ref int errorcode)
        {
            // The connection is checked first, then the same three-bus gate as the other Bus
            // methods.
            if (!IsConnected)
                return MotionControllerResult.NoConnect;

            else if (EtherCATFeature.Enabled || CANOpenFeature.Enabled || RTEXFeature.Enabled)
            {
                bool result = false;
                result = Client.NMCGetAxisErrCode(axis, ref errorcode);
                if (result)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
        }
        public override MotionControllerResult BusClearAxisErrorCode(int axis)
        {
            // Same three-bus gate, with no connection check before the client call.
            if (EtherCATFeature.Enabled || CANOpenFeature.Enabled || RTEXFeature.Enabled)
            {
                bool result = Client.NMCClearAxisErrCode(axis);
                if (result)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
        }
        public override MotionControllerResult BusGetConsumeTime(ref uint Average_time, ref uint Max_time, ref ulong Cycles)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            // Timing statistics are gated on EtherCAT or RTEX only, so a controller with only
            // CANOpen enabled gets NoSupport.
            if (EtherCATFeature.Enabled || RTEXFeature.Enabled)
            {
                bool result = false;
                result = Client.NMCGetConsumeTime(ref Average_time, ref Max_time, ref Cycles);
                if (result)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
        }
        public override MotionControllerResult BusClearConsumeTime()
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            // Clears the statistics read by BusGetConsumeTime, under the same EtherCAT-or-RTEX
            // gate.
            if (EtherCATFeature.Enabled || RTEXFeature.Enabled)
            {
                bool result = Client.NMCClearConsumeTime();
                if (result)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
        }
        public override MotionControllerResult BusGetPrelineTime(int type, ref uint Averagetime, ref uint Maxtime, ref ulong Cycles)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            if (EtherCATFeature.Enabled || RTEXFeature.Enabled)
            {
                bool result = false;
                // type passes through unchanged to GetPerlineTime, and the three timing values are
                // written back through ref.
                result = Client.GetPerlineTime(type, ref Averagetime, ref Maxtime, ref Cycles);
                if (result)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
        }
        public override MotionControllerResult BusSetAxisIOOut(int axis, bool[] state)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            if (EtherCATFeature.Enabled || RTEXFeature.Enabled)
            {
                uint data = 0;
                // state is packed into one uint by BoolArrayToUInt and sent in a single call, so
                // at most 32 bits reach the card. Unlike CANWriteIOOut, there is no port splitting
                // here.
                BoolArrayToUInt(state, ref data);
                bool result = Client.NMCSetAxisIOOut(axis, data);
                if (result)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
        }
        public override MotionControllerResult BusGetAxisIOOut(int axis, bool[] state)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            if (EtherCATFeature.Enabled || RTEXFeature.Enabled)
            {
                uint data = 0;
                bool result = Client.NMCGetAxisIOOut(axis, ref data);
                if (result)
                {
                    // The output word is unpacked into the caller's array only on success.
                    UIntToBoolArray(data, state);
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
        }
        public override MotionControllerResult BusGetAxisIOIn(int axis, bool[] state)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            if (EtherCATFeature.Enabled || RTEXFeature.Enabled)
            {
                uint data = 0;
                // Same pattern as BusGetAxisIOOut, reading the axis input word instead.
                bool result = Client.NMCGetAxisIOIn(axis, ref data);
                if (result)
                {
                    UIntToBoolArray(data, state);
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
        }
        #region [ EtherCAT Protocol ]
        public override MotionControllerResult EtherCATGetErrorCode(int port, ref int errorcode)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            else if (EtherCATFeature.Enabled)
            {
                bool result = false;
                // The logical port is translated by EtherCATGetPortId before it reaches the
                // client.
                result = Client.NMCGetErrorCode(EtherCATGetPortId(port), ref errorcode);
                if (result)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
        }
        public override MotionControllerResult EtherCATClearErrorCode(int port)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            else if (EtherCATFeature.Enabled)
            {
                bool result = false;
                // Uses the same port translation as EtherCATGetErrorCode.
                result = Client.NMCClearErrorCode(EtherCATGetPortId(port));
                if (result)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
        }
        public override MotionControllerResult EtherCATDownloadENI(string data)
        {
            bool result = false;
            // The text is sent as UTF-8 bytes with third argument 200, the same number
            // EtherCATUploadENI passes when reading.
            byte[] buf = System.Text.Encoding.UTF8.GetBytes(data);
            result = Client.DownloadMemFile(buf, "", 200);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATUploadENI(ref string data)
        {
            bool result = false;
            byte[] buf = null;
            result = Client.UploadMemFile(ref buf, "", 200);
            if (result)
            {
                // A successful upload that returns a null or empty buffer gives data = null rather
                // than an empty string.
                if (buf == null || buf.Length <= 0)
                {
                    data = null;
                }
                else
                {
                    data = System.Text.Encoding.UTF8.GetString(buf);
                }
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATDownloadSettings(string data)
        {
            bool result = false;
            // Settings use 201 where ENI uses 200; download and upload both pass 201, so the two
            // calls address the same slot.
            byte[] buf = System.Text.Encoding.UTF8.GetBytes(data);
            result = Client.DownloadMemFile(buf, "", 201);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATUploadSettings(ref string data)
        {
            bool result = false;
            byte[] buf = null;
            result = Client.UploadMemFile(ref buf, "", 201);
            if (result)
            {
                // Same empty-buffer rule as EtherCATUploadENI: no bytes yields null.
                if (buf == null || buf.Length <= 0)
                {
                    data = null;
                }
                else
                {
                    data = System.Text.Encoding.UTF8.GetString(buf);
                }
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATBeginScan()
        {
            // Both scan start and scan stop pass 0 to the client.
            bool result = Client.StartScanEtherCAT(0);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATEndScan()
        {
            bool result = Client.StopScanEtherCAT(0);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATWriteScanData(byte[] data)
        {
            bool result = false;
            byte[] buf = data;
            // The caller's array reference is passed directly, with 202 as the third argument,
            // matching EtherCATReadScanData.
            result = Client.DownloadMemFile(buf, "", 202);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATReadScanData(ref byte[] data)
        {
            bool result = false;
            // data is passed by ref straight to UploadMemFile, so any assignment the client makes
            // reaches the caller even on failure. No empty-buffer handling happens here.
            result = Client.UploadMemFile(ref data, "", 202);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATSetSimulateMode(bool simulate)
        {
            // Simulation maps to work mode 0 and real operation to 1; EtherCATGetSimulateMode
            // applies the inverse mapping.
            ushort ctrlMode = (ushort)(simulate ? 0 : 1);
            bool result = Client.NMCSetControllerWorkMode(ctrlMode);
            if (result)
            {
                // SystemFeature.SimulateMode is updated only after the card accepts the mode, so a
                // failed call leaves the cached flag unchanged.
                SystemFeature.SimulateMode = simulate;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATGetSimulateMode(ref bool simulate)
        {
            ushort ctrlMode = (ushort)0;
            bool result = Client.NMCGetControllerWorkMode(ref ctrlMode);
            if (result)
            {
                // Only mode 0 counts as simulation; every other mode reads as false.
                simulate = (ctrlMode == 0) ? true : false;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATSetCycleTime(int us)
        {
            // us is passed unchanged. TraceFileUpload reads this cycle back through
            // EtherCATGetCycleTime to time its samples.
            bool result = Client.NMCSetCycleTime(us);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATGetCycleTime(ref int us)
        {
            bool result = Client.NMCGetCycleTime(ref us);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATSetSlaveOD(int port, int nodeid, int index, int subindex, int datasize, int value)
        {
            // port is mapped through EtherCATGetPortId; node, index, subindex, size and value pass
            // through unchanged.
            bool result = Client.NMCSetSlaveOD(EtherCATGetPortId(port), nodeid, index, subindex, datasize, value);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATGetSlaveOD(int port, int nodeid, int index, int subindex, int datasize, ref int value)
        {
            // Same argument handling as EtherCATSetSlaveOD, with value returned through ref.
            bool result = Client.NMCGetSlaveOD(EtherCATGetPortId(port), nodeid, index, subindex, datasize, ref value);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATClearAlarm(int port, int nodeid)
        {
            // Alarms are cleared per node after the same port translation as the other port-based
            // EtherCAT calls.
            bool result = Client.NMCClearAlarm(EtherCATGetPortId(port), nodeid);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATWriteIOOut(int nodeid, int io, bool status)
        {
            // Single-bit EtherCAT IO calls use the same client methods as the CAN single-bit
            // calls, without a connection or feature check.
            bool result = Client.NMCWriteIOOut(nodeid, io, status);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATReadIOOut(int nodeid, int io, ref bool status)
        {
            bool result = Client.NMCReadIOOut(nodeid, io, ref status);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATReadIOIn(int nodeid, int io, ref bool status)
        {
            bool result = Client.NMCReadIOIn(nodeid, io, ref status);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATWriteIOOut(int nodeid, int port, int status)
        {
            // The port overloads move a whole int word per port instead of a single bit.
            bool result = Client.NMCWriteIOOut(nodeid, port, status);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATReadIOOut(int nodeid, int port, ref int status)
        {
            bool result = Client.NMCReadIOOut(nodeid, port, ref status);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATReadIOIn(int nodeid, int port, ref int status)
        {
            bool result = Client.NMCReadIOIn(nodeid, port, ref status);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult EtherCATGetAxisStateMachine(MotionControllerAxisStateMachines[] state)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            else if (!EtherCATFeature.Enabled)
            {
                return MotionControllerResult.NoSupport;
            }
            else
            {
                // A null or empty array succeeds without calling the client.
                if (state == null || state.Length <= 0)
                    return MotionControllerResult.Success;
                // A buffer sized to the caller's array is passed by reference to its first
                // element, along with axis 255. Each entry is then cast directly to the enum, so
                // codes with no named member stay as raw numeric enum values.
                ushort[] _state = new ushort[state.Length];
                bool result = Client.NMCGetAxisStateMachine(255, ref _state[0]);
                if (result)
                {
                    for (int i = 0; i < state.Length; i++)
                    {
                        state[i] = (MotionControllerAxisStateMachines)_state[i];
                    }
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
        }
        public override MotionControllerResult EtherCATGetAxisType(MotionControllerAxisTypes[] type)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            else if (!EtherCATFeature.Enabled)
            {
                return MotionControllerResult.NoSupport;
            }
            else
            {
                if (type == null || type.Length <= 0)
                    return MotionControllerResult.Success;
                ushort[] _type = new ushort[type.Length];
                // Same buffer call as the array form of EtherCATGetAxisStateMachine: axis 255 and
                // a reference to the first element.
                bool result = Client.NMCGetAxisType(255, ref _type[0]);
                if (result)
                {
                    for (int i = 0; i < type.Length; i++)
                    {
                        // Codes 0-3 map to Virtual, EtherCAT, CANOpen and Pulse; any other code
                        // becomes Unknown.
                        switch (_type[i])
                        {
                            case 0:
                                type[i] = MotionControllerAxisTypes.Virtual;
                                break;
                            case 1:
                                type[i] = MotionControllerAxisTypes.EtherCAT;
                                break;
                            case 2:
                                type[i] = MotionControllerAxisTypes.CANOpen;
                                break;
                            case 3:
                                type[i] = MotionControllerAxisTypes.Pulse;
                                break;
                            default:
                                type[i] = MotionControllerAxisTypes.Unknown;
                                break;
                        }
                    }
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
        }
        public override MotionControllerResult EtherCATGetAxisStateMachine(int axis, ref MotionControllerAxisStateMachines state)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            else if (!EtherCATFeature.Enabled)
            {
                return MotionControllerResult.NoSupport;
            }
            else
            {
                ushort _state = 0;
                // The single-axis form passes the axis number itself instead of 255, and casts the
                // code straight to the enum.
                bool result = Client.NMCGetAxisStateMachine(axis, ref _state);
                if (result)
                {
                    state = (MotionControllerAxisStateMachines)_state;
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
        }
        public override MotionControllerResult EtherCATGetAxisType(int axis, ref MotionControllerAxisTypes type)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            else if (!EtherCATFeature.Enabled)
            {
                return MotionControllerResult.NoSupport;
            }
            else
            {
                ushort _type = 0;
                bool result = Client.NMCGetAxisType(axis, ref _type);
                if (result)
                {
                    // Same code-to-type mapping as the array form, with Unknown for anything above
                    // 3.
                    switch (_type)
                    {
                        case 0:
                            type = MotionControllerAxisTypes.Virtual;
                            break;
                        case 1:
                            type = MotionControllerAxisTypes.EtherCAT;
                            break;
                        case 2:
                            type = MotionControllerAxisTypes.CANOpen;
                            break;
                        case 3:
                            type = MotionControllerAxisTypes.Pulse;
                            break;
                        default:
                            type = MotionControllerAxisTypes.Unknown;
                            break;
                    }
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
        }
        public override MotionControllerResult EtherCATGetAxisStatusWord(int axis, ref int word)
        {
            if (!IsConnected)
                return MotionControllerResult.NoConnect;
            else if (!EtherCATFeature.Enabled)
            {
                return MotionControllerResult.NoSupport;
            }
            else
            {
                // word is written by the client through ref; its bits are not decoded here.
                bool result = Client.NMCGetAxisStatusWord(axis, ref word);
                if (result)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
        }
        #endregion
        #endregion
    }
}
