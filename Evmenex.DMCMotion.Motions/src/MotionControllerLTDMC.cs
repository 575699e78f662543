/*
 * Adapts a motion card to the shared controller interface by passing each call to a
 * MotionClientLTDMC and turning its bool result into a MotionControllerResult. The constructor
 * fills the feature tables, and later code branches on three of them: EtherCATFeature.Enabled,
 * SystemFeature.EmgType and LinerFeature.CoordinateNum. Most public methods share one shape:
 * return NoConnect when IsConnected is false, make one client call, then map true to Success and
 * false to Error. DownloadSetting is the large exception. It walks a settings object section by
 * section and pushes each enabled group to the card for every axis or coordinate system. The
 * client's ErrorDisconnect event flows back through Client_ErrorDisconnect, which clears
 * IsConnected so later calls return NoConnect.
 */
using System;

using Evmenex.DMCMotion.Motions;
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.Motions
{
    public partial class MotionControllerLTDMC : MotionControllerBase
    {
        /// <summary>
        /// This hides the base property with the typed client. The getter returns null if
        /// base.Client holds some other client type.
        /// </summary>
        public new MotionClientLTDMC Client
        {
            get { return base.Client as MotionClientLTDMC; }
            // The setter stores the value in base.Client unchecked, so null or a fresh client can
            // be assigned. Each getter call repeats the as-cast against whatever the base
            // currently holds.
            set { base.Client = value; }
        }
        private double _LinerSpeedRatio = 1;
        private LinerProfile _LinerProfile = null;
        private bool _LastDataSend = false;

        private int _TraceFileAxisNum = 0;
        private double _TraceIntervalus = 500.0;
        private TraceFileSources _TraceFileSource = TraceFileSources.Cmd;
        private ushort _RTEXStartLogNode = 0;

        /// <summary>
        /// The id is cast to ushort for the client, so ids outside 0..65535 wrap. The feature flags
        /// set below are what DownloadSetting and the reset and firmware methods branch on.
        /// </summary>
        protected MotionControllerLTDMC(int id)
        {
            // CardId keeps the full int, while the client gets the ushort cast on the next line.
            // The two can differ when the id is outside 0..65535.
            this.ControllerFeature.CardId = id;
            // The typed getter used on the next line returns this same object, because the setter
            // has just stored a MotionClientLTDMC.
            this.Client = new MotionClientLTDMC((ushort)id);
            // The handler is attached only to the client created here. A client assigned later
            // through the Client setter gets no ErrorDisconnect handler unless one is added again.
            this.Client.ErrorDisconnect += new EventHandler(Client_ErrorDisconnect);

            // Axis makes DownloadSetting write EMG mode per axis, from the SetAxisEMG and
            // SetAxisEMGInvert arrays.
            this.SystemFeature.EmgType = MotionControllerEmgTypes.Axis;

            this.AxisFeature.Enabled = true;
            // The flags are combined with bitwise OR into one value, so callers test single bits.
            // Eight input signals are advertised, and two output signals are set on the next line.
            this.AxisFeature.AxisIOInStatusType = MotionControllerAxisIOInStatusTypes.InStatusEL1 |
                                            MotionControllerAxisIOInStatusTypes.InStatusEL2 |
                                            MotionControllerAxisIOInStatusTypes.InStatusORG |
                                            MotionControllerAxisIOInStatusTypes.InStatusEMG |
                                            MotionControllerAxisIOInStatusTypes.InStatusDSTP |
                                            MotionControllerAxisIOInStatusTypes.InStatusALM |
                                            MotionControllerAxisIOInStatusTypes.InStatusLTC |
                                            MotionControllerAxisIOInStatusTypes.InStatusINP;
            this.AxisFeature.AxisIOOutStatusType = MotionControllerAxisIOOutStatusTypes.OutStatusERC | MotionControllerAxisIOOutStatusTypes.OutStatusRDY;
            // Time means acceleration is given as a time, not a rate. The liner feature below uses
            // the same setting.
            this.AxisFeature.AccSetType = MotionControllerAccSetTypes.Time;
            this.AxisFeature.AxisProperty = MotionControllerAxisProperty.Level1 | MotionControllerAxisProperty.Level2 | MotionControllerAxisProperty.AccIncLimit | MotionControllerAxisProperty.DecCalculate | MotionControllerAxisProperty.System;

            this.HomeFeature.Enabled = true;
            // HomeModeInput is false, yet the EtherCAT branch of DownloadSetting still reads the
            // SetHomeModeInput array for every axis.
            this.HomeFeature.HomeModeInput = false;
            // Ten home modes are advertised. DownloadSetting converts the one chosen per axis with
            // HomeModeToInt before sending it.
            this.HomeFeature.HomeModes = HomeModes.HomeModeEL |
                                        HomeModes.HomeModeORG |
                                        HomeModes.HomeModeLH |
                                        HomeModes.HomeModeLHEL |
                                        HomeModes.HomeModeLHORG |
                                        HomeModes.HomeModeEZERO |
                                        HomeModes.HomeModeELEZERO |
                                        HomeModes.HomeModeORGEZERO |
                                        HomeModes.HomeModeORGEL |
                                        HomeModes.HomeModeCurrent;
            this.HomeFeature.HomeProfileType = MotionControllerHomeProfileTypes.Speed | MotionControllerHomeProfileTypes.SpeedUnit | MotionControllerHomeProfileTypes.Acc | MotionControllerHomeProfileTypes.AccUnit;

            this.LinerFeature.Enabled = true;
            // DownloadSetting runs its vector profile loops over exactly this many coordinate
            // systems.
            this.LinerFeature.CoordinateNum = 2;
            this.LinerFeature.LinerAccSetType = MotionControllerAccSetTypes.Time;
            // Tor is advertised only for buffered moves; no single-move profile type is set here.
            this.LinerFeature.LinerBufferProfileType = MotionControllerLinerProfileTypes.Speed | MotionControllerLinerProfileTypes.SpeedUnit |
                                                        MotionControllerLinerProfileTypes.Acc | MotionControllerLinerProfileTypes.AccUnit | MotionControllerLinerProfileTypes.Tor;
            // Six buffer actions are declared. Single moves get LinerActions.None two statements
            // below.
            this.LinerFeature.LinerBufferActions = LinerActions.LinerClear | LinerActions.LinerClearAll | LinerActions.LinerStop
                                                    | LinerActions.LinerDecStop | LinerActions.LinerPause | LinerActions.LinerResume;
            this.LinerFeature.LinerArcLimit = true;
            this.LinerFeature.LinerBufferBlend = true;
            this.LinerFeature.LinerBufferChangeSpeedRatioEnabled = true;
            this.LinerFeature.LinerBufferLookAhead = true;
            this.LinerFeature.LinerBufferLookAheadModes = MotionControllerLookAheadModes.STime | MotionControllerLookAheadModes.SpeedRate;
            this.LinerFeature.LinerBufferMutiSpeed = true;
            // The buffered types include Home and Line, while the single types set below omit
            // both. Only the arcs and User1..User7 are offered for single moves.
            this.LinerFeature.LinerBufferTypes = LinerTypes.Home | LinerTypes.Line | LinerTypes.ArcCenter | LinerTypes.ArcRadius | LinerTypes.User1 | LinerTypes.User2 | LinerTypes.User3 | LinerTypes.User4 | LinerTypes.User5 | LinerTypes.User6 | LinerTypes.User7;
            this.LinerFeature.LinerSingleActions = LinerActions.None;
            this.LinerFeature.LinerSingleTypes = LinerTypes.ArcCenter | LinerTypes.ArcRadius | LinerTypes.User1 | LinerTypes.User2
                                                                                            | LinerTypes.User3 | LinerTypes.User4 | LinerTypes.User5 | LinerTypes.User6 | LinerTypes.User7;

            this.EncoderFeature.Enabled = true;
            this.PVTFeature.Enabled = true;
            this.PWMFeature.Enabled = false;
            this.IOFeature.Enabled = true;
            // These fixed counts of 16 inputs and 16 outputs are what the feature table reports.
            // GetIONum instead asks the card.
            this.IOFeature.InNum = 16;
            this.IOFeature.OutNum = 16;
            // AD disabled here matches GetADCNum, which answers NoSupport whenever the card is
            // connected.
            this.ADFeature.Enabled = false;
            this.DAFeature.Enabled = false;
            this.LTCFeature.Enabled = false;


            this.HomeLatchFeature.Enabled = false;
            this.EZLatchFeature.Enabled = false;


            this.CompareFeature.Enabled = true;
            // The standard compare and the 2D compare below advertise the same five actions.
            this.CompareFeature.CompareActions = CompareActions.START |
                                                CompareActions.STOP |
                                                CompareActions.CLEAR |
                                                CompareActions.PULSEMODE |
                                                CompareActions.LEVELMODE;
            this.Compare2DFeature.Enabled = true;
            this.Compare2DFeature.CompareActions = CompareActions.START |
                                                  CompareActions.STOP |
                                                  CompareActions.CLEAR |
                                                  CompareActions.PULSEMODE |
                                                  CompareActions.LEVELMODE;
            this.CompareHFeature.Enabled = true;
            // Four high-speed compare units are advertised.
            this.CompareHFeature.CompareHNum = 4;

            this.HandwheelFeature.Enabled = true;

            this.CANFeature.Enabled = true;
            // The CAN feature declares a ceiling of 8 nodes. CANopen itself stays disabled on the
            // next line.
            this.CANFeature.NodeNumMax = 8;
            this.CANOpenFeature.Enabled = false;

            // With EtherCAT disabled, FirmwareUpdate uses DownloadFirmware, ColdReset uses
            // BoardReset, and homing uses SetHomeMode, unless the flag is set elsewhere.
            this.EtherCATFeature.Enabled = false;
            this.TraceFeature.Enabled = false;
        }

        /// <summary>
        /// IsConnected is cleared before the event is raised, so handlers already see the
        /// disconnected state.
        /// </summary>
        private void Client_ErrorDisconnect(object sender, EventArgs e)
        {
            // Clearing the flag first makes every NoConnect guard in this class trip from now on,
            // even during the handlers of OnConnectError.
            this.IsConnected = false;
            this.OnConnectError();
        }

        /// <summary>
        /// Sent without an IsConnected check, so the stop command is always attempted.
        /// </summary>
        public override MotionControllerResult EmgStop()
        {
            bool success = false;
            // Client must currently be a MotionClientLTDMC. If base.Client holds another type, the
            // typed getter yields null and this call throws NullReferenceException.
            success = this.Client.EmgStop();
            if (success)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// The transfer routine depends on EtherCATFeature.Enabled, not on the file.
        /// </summary>
        public override MotionControllerResult FirmwareUpdate(string path)
        {
            if (!this.IsConnected)
            {
                // Nothing is sent to the card when disconnected, so a failed transfer and a
                // missing connection stay distinguishable to the caller.
                return MotionControllerResult.NoConnect;
            }

            bool success = false;

            if (this.EtherCATFeature.Enabled)
            {
                // The path is passed unchanged, together with an empty string and a fixed 3. This
                // method does not check that the file exists.
                success = this.Client.Downloadfile(path, "", 3);
            }
            else
            {
                // The non-EtherCAT route takes only the path.
                success = this.Client.DownloadFirmware(path);
            }

            if (success)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Sends a soft reset after the connection guard. Success reflects only the client's return
        /// value; this method does not reconnect or refresh any state.
        /// </summary>
        public override MotionControllerResult WarmReset()
        {
            if (!this.IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool success = false;
            // Unlike ColdReset, this call does not depend on the EtherCAT flag.
            success = this.Client.SoftReset();

            if (success)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// The reset call depends on the EtherCAT flag: ColdReset when it is set, BoardReset
        /// otherwise.
        /// </summary>
        public override MotionControllerResult ColdReset()
        {
            if (!this.IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            // The flag is read at call time, so changing EtherCATFeature.Enabled after
            // construction switches which reset the card receives.
            if (this.EtherCATFeature.Enabled)
            {
                bool success = false;
                success = this.Client.ColdReset();
                if (success)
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
                bool success = false;
                success = this.Client.BoardReset();
                if (success)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
        }

        /// <summary>
        /// Unlike WarmReset and ColdReset, this method has no IsConnected guard. A disconnected
        /// controller therefore gets whatever the client returns, mapped to Success or Error, and
        /// never NoConnect.
        /// </summary>
        public override MotionControllerResult OriginalReset()
        {
            bool success = false;
            // The client call is made with no arguments taken from this object's state.
            success = this.Client.OriginalReset();

            if (success)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// NoConnect is checked before NoSupport. ProgressEnabled is not set in this class's
        /// constructor.
        /// </summary>
        public override MotionControllerResult GetProgress(ref double progress)
        {
            if (!this.IsConnected)
                return MotionControllerResult.NoConnect;
            else if (!this.SystemFeature.ProgressEnabled)
                return MotionControllerResult.NoSupport;
            else
            {
                bool success = false;
                // progress is passed straight through by ref. On Error it holds whatever the
                // client left there, and on NoConnect or NoSupport it is untouched.
                success = this.Client.GetProgress(ref progress);

                if (success)
                {
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
        }

        /// <summary>
        /// version is written by the client directly. Callers should read it only after Success,
        /// because an Error may leave it unchanged or partly set.
        /// </summary>
        public override MotionControllerResult GetCardVersion(ref uint version)
        {
            if (!this.IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool success = false;
            success = this.Client.GetCardVersion(ref version);

            if (success)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Both numbers come from one client call, so they are reported together or not at all as
        /// far as the result code goes.
        /// </summary>
        public override MotionControllerResult GetCardSoftVersion(ref uint firmid, ref uint subfirmid)
        {
            if (!this.IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool success = false;
            success = this.Client.GetCardSoftVersion(ref firmid, ref subfirmid);

            if (success)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// Same guard-and-map shape as GetCardVersion; the library version is filled in by the
        /// client.
        /// </summary>
        public override MotionControllerResult GetCardLibVersion(ref uint version)
        {
            if (!this.IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool success = false;
            success = this.Client.GetCardLibVersion(ref version);

            if (success)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// The string is a ref parameter filled by the client. On NoConnect the caller's original
        /// reference comes back untouched.
        /// </summary>
        public override MotionControllerResult GetReleaseVersion(ref string version)
        {
            if (!this.IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool success = false;
            success = this.Client.GetReleaseVersion(ref version);

            if (success)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// num is written only on success. The uint-to-int cast is unchecked, so counts above
        /// int.MaxValue turn negative.
        /// </summary>
        public override MotionControllerResult GetAxisNum(ref int num)
        {
            if (!this.IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool success = false;
            // A local is used because the client reports a uint. The caller's num changes only
            // after the client succeeds, and a stale num survives an Error.
            uint _num = 0;
            success = this.Client.GetTotalAxisNum(ref _num);

            if (success)
            {
                num = (int)_num;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        public override MotionControllerResult GetIONum(ref int innum, ref int outnum)
        {
            if (!this.IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            bool success = false;
            // Unlike GetAxisNum, the caller's innum and outnum go straight to the client, so they
            // may change even when Error is returned. The counts come from the card, not from
            // IOFeature.InNum and OutNum.
            success = this.Client.GetTotalIONum(ref innum, ref outnum);

            if (success)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }

        /// <summary>
        /// A disconnected caller gets NoConnect rather than NoSupport.
        /// </summary>
        public override MotionControllerResult GetADCNum(ref int innum, ref int outnum)
        {
            if (!this.IsConnected)
            {
                return MotionControllerResult.NoConnect;
            }

            // innum and outnum are never written on either path.
            return MotionControllerResult.NoSupport;
        }

        /// <summary>
        /// Order matters: each step below is sent for all axes before the next step starts. A false
        /// result only ends the axis loop of that step; later steps still run. motionset must be a
        /// MotionControllerSetLTDMC, because the as-cast yields null for any other type.
        /// </summary>
        public override MotionControllerResult DownloadSetting(MotionControllerSetBase motionset)
        {
            if (motionset == null) return MotionControllerResult.NoSupport;

            // The configured AxisNum sets the loop count, not the count read from the card. When
            // it is zero, no per-axis setting is written.
            int axisnum = this.AxisFeature.AxisNum;
            MotionControllerSetLTDMC pset = motionset as MotionControllerSetLTDMC;

            // The client is read once, so every call in this method goes to the same client even
            // if Client is reassigned meanwhile.
            MotionClientLTDMC client = this.Client;

            // success holds only the latest call's result. failed collects failures across all
            // steps and alone decides the final result. For example, if the INP step fails at axis
            // 2, the later steps still run and the method returns Error.
            bool success = false;
            bool failed = false;
            int i;
            // This first INP pass sends false as the first flag and the axis value as the second.
            // GetValue(i) is unboxed to bool, so each element must really be a bool.
            if (pset.SetINP.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    // ToAxisIndex maps loop position i to the axis number sent to the card. Every
                    // per-axis step below uses it, except the vector profile loops.
                    success = client.SetInpMode(this.ToAxisIndex(i), false, (bool)pset.SetINP.GetValue(i));
                    if (!success) { failed = true; break; }
                }
            }

            if (pset.SetEquiv.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    // Unboxing with (double) needs a boxed double exactly. A boxed int or float
                    // element throws InvalidCastException instead of converting.
                    success = client.SetEquiv(this.ToAxisIndex(i), (double)pset.SetEquiv.GetValue(i));
                    if (!success) { failed = true; break; }
                }
            }

            if (pset.SetALM.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    // Gated only on SetALM.Enabled, yet SetALMInvert is read too, so both arrays
                    // need axisnum entries.
                    success = client.SetAlmMode(this.ToAxisIndex(i), ((bool[])pset.SetALM.Value)[i], ((bool[])pset.SetALMInvert.Value)[i]);
                    if (!success) { failed = true; break; }
                }
            }
            // The constructor sets EmgType to Axis, so the per-axis branch is the one normally
            // taken. Any EmgType other than OnlyOne or Axis writes no EMG setting.
            if (this.SystemFeature.EmgType == MotionControllerEmgTypes.OnlyOne)
            {
                if (pset.SetEMGEnabled.Enabled || pset.SetEMGInvert.Enabled)
                {
                    // OnlyOne sends one scalar pair through the index of axis 0. In this branch
                    // SetEMGEnabled.Value and SetEMGInvert.Value must be bool, not arrays.
                    success = client.SetEMGMode(this.ToAxisIndex(0), (bool)pset.SetEMGEnabled.Value, (bool)pset.SetEMGInvert.Value);
                    if (!success) failed = true;
                }
            }
            else if (this.SystemFeature.EmgType == MotionControllerEmgTypes.Axis)
            {
                // Either flag starts the loop, and both arrays are cast and indexed for every
                // axis. So both need axisnum bool entries, even when only one flag is enabled.
                if (pset.SetAxisEMG.Enabled || pset.SetAxisEMGInvert.Enabled)
                {
                    for (i = 0; i < axisnum; i++)
                    {
                        success = client.SetEMGMode(this.ToAxisIndex(i), ((bool[])pset.SetAxisEMG.Value)[i], ((bool[])pset.SetAxisEMGInvert.Value)[i]);
                        if (!success) { failed = true; break; }
                    }
                }
            }

            // Any one of the three flags sends all three values. So SetELEnabled, SetELLogic and
            // SetELStop must each hold an array of at least axisnum entries, even when their own
            // Enabled is false.
            if (pset.SetELEnabled.Enabled || pset.SetELLogic.Enabled || pset.SetELStop.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    // Each enum goes through its helper, then is cast to ushort for the client.
                    success = client.SetELMode(this.ToAxisIndex(i), (ushort)this.ELEnableTypeToInt(((MotionControllerELEnableTypes[])pset.SetELEnabled.Value)[i])
                        , (ushort)this.ELLogicTypeToInt(((MotionControllerELLogicTypes[])pset.SetELLogic.Value)[i])
                        , (ushort)this.ELStopTypeToInt(((MotionControllerELStopTypes[])pset.SetELStop.Value)[i]));
                    if (!success) { failed = true; break; }
                }
            }

            // Any of the five flags triggers the call, which reads all five arrays. Three arrays
            // must be bool[] and two double[], each with axisnum entries.
            if (pset.SetSoftEL.Enabled || pset.SetSoftELEncode.Enabled || pset.SetSoftELDec.Enabled || pset.SetSoftELREV.Enabled || pset.SetSoftELFWD.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    // The limits are cast from double to int, which truncates toward zero: 12.7
                    // becomes 12 and -12.7 becomes -12.
                    success = client.SetSoftlimit(this.ToAxisIndex(i)
                        , ((bool[])pset.SetSoftEL.Value)[i]
                        , ((bool[])pset.SetSoftELEncode.Value)[i]
                        , ((bool[])pset.SetSoftELDec.Value)[i]
                        , (int)((double[])pset.SetSoftELREV.Value)[i]
                        , (int)((double[])pset.SetSoftELFWD.Value)[i]);
                    // There is no break here, unlike most steps. A failing axis marks the download
                    // failed, but the remaining axes still get their soft limits.
                    if (!success) failed = true;
                }
            }


            if (pset.SetEncodeMode.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    // Each encoder mode is converted through EncodeModeToInt before being sent.
                    success = client.SetCounterInmode(this.ToAxisIndex(i), (ushort)this.EncodeModeToInt(((EncodeModes[])pset.SetEncodeMode.Value)[i]));
                    if (!success) { failed = true; break; }
                }
            }

            if (pset.SetEncodeReverse.Enabled)
            {
            }

            if (pset.SetEncodeZInvert.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    // One bool per axis selects the Z-signal setting; no invert pair is involved.
                    success = client.SetEzMode(this.ToAxisIndex(i), ((bool[])pset.SetEncodeZInvert.Value)[i]);
                    if (!success) { failed = true; break; }
                }
            }

            // Home settings are written for every axis on every download. They are not gated on an
            // Enabled flag, so every home array must be filled.
            for (i = 0; i < axisnum; i++)
            {
                // The flag is checked inside the loop, but nothing in the loop changes it. Every
                // axis therefore takes the same branch.
                if (this.EtherCATFeature.Enabled)
                {
                    // This branch does not break on failure, so every axis is attempted.
                    success = client.NMCSetHomeProfile(this.ToAxisIndex(i)
                                                     , (ushort)((int[])pset.SetHomeModeInput.Value)[i]
                                                     , ((double[])pset.SetHomeLowSpeed.Value)[i]
                                                     , ((double[])pset.SetHomeHighSpeed.Value)[i]
                                                     , ((double[])pset.SetHomeAcc.Value)[i]
                                                     , ((double[])pset.SetHomeDec.Value)[i]
                                                     , 0);
                    if (!success) failed = true;
                }
                else
                {
                    // Passed as a double: 0 for LowSpeed, 1 for every other speed mode.
                    double speedmode = (HomeSpeedModes)pset.SetHomeSpeedMode.GetValue(i) == HomeSpeedModes.LowSpeed ? 0 : 1;
                    // dir is false only when the latch source is Cmd; every other source gives
                    // true.
                    bool dir = ((PositionSources[])pset.SetHomeLatchSource.Value)[i] == PositionSources.Cmd ? false : true;
                    success = client.SetHomeMode(this.ToAxisIndex(i)
                                                        , ((bool[])pset.SetHomeDir.Value)[i]
                                                        , speedmode
                                                        , (ushort)this.HomeModeToInt(((HomeModes[])pset.SetHomeMode.Value)[i])
                                                        , dir);
                    // A break here leaves the whole home loop, so the remaining axes get neither
                    // home mode nor profile. The steps after the loop still run.
                    if (!success) { failed = true; break; }

                    // Pin logic is sent only in the non-EtherCAT branch. The EtherCAT branch never
                    // reads SetHomeInvert.
                    if (pset.SetHomeInvert.Enabled)
                    {
                        success = client.SetHomePinLogic(this.ToAxisIndex(i)
                                                   , ((bool[])pset.SetHomeInvert.Value)[i]);
                        if (!success) { failed = true; break; }
                    }

                    // Any of the four flags sends low speed, high speed and acc together. The last
                    // argument is always 0.
                    if (pset.SetHomeLowSpeed.Enabled || pset.SetHomeHighSpeed.Enabled || pset.SetHomeAcc.Enabled || pset.SetHomeDec.Enabled)
                    {
                        success = client.SetHomeProfileUnit(this.ToAxisIndex(i)
                                                     , ((double[])pset.SetHomeLowSpeed.Value)[i]
                                                     , ((double[])pset.SetHomeHighSpeed.Value)[i]
                                                     , ((double[])pset.SetHomeAcc.Value)[i]
                                                     , 0);
                        if (!success) { failed = true; break; }
                    }
                }
            }

            if (pset.SetBacklash.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    // One double per axis goes to the unit-based backlash call.
                    success = client.SetBacklashUnit(this.ToAxisIndex(i)
                                                , ((double[])pset.SetBacklash.Value)[i]);
                    if (!success) { failed = true; break; }
                }
            }

            if (pset.SetSCurve.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    // One double per axis sets the S-curve value. The vector S-curve for
                    // coordinate systems is handled separately below.
                    success = client.SetSProfile(this.ToAxisIndex(i), ((double[])pset.SetSCurve.Value)[i]);
                    if (!success) { failed = true; break; }
                }
            }

            // SupportPositionModeHas is asked without the axis index, so the Pulse or Unit choice
            // is the same for every axis. A break in either branch ends this loop for all later
            // axes.
            for (i = 0; i < axisnum; i++)
            {
                // Pulse is tested first, so an axis that supports both modes gets SetProfile and
                // never SetProfileUnit. An axis that supports neither gets no speed profile.
                if (this.AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
                {
                    // Any of the five flags sends all five values, so every speed array must be
                    // double[] with axisnum entries.
                    if (pset.SetStartSpeed.Enabled || pset.SetSpeed.Enabled || pset.SetAcc.Enabled || pset.SetDec.Enabled || pset.SetEndSpeed.Enabled)
                    {
                        success = client.SetProfile(this.ToAxisIndex(i)
                                                    , ((double[])pset.SetStartSpeed.Value)[i]
                                                    , ((double[])pset.SetSpeed.Value)[i]
                                                    , ((double[])pset.SetAcc.Value)[i]
                                                    , ((double[])pset.SetDec.Value)[i]
                                                    , ((double[])pset.SetEndSpeed.Value)[i]);
                        if (!success) { failed = true; break; }
                    }
                }
                else if (this.AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
                {
                    if (pset.SetStartSpeed.Enabled || pset.SetSpeed.Enabled || pset.SetAcc.Enabled || pset.SetDec.Enabled || pset.SetEndSpeed.Enabled)
                    {
                        // Same five arrays and order as SetProfile above; only the client method
                        // differs.
                        success = client.SetProfileUnit(this.ToAxisIndex(i)
                                                            , ((double[])pset.SetStartSpeed.Value)[i]
                                                            , ((double[])pset.SetSpeed.Value)[i]
                                                            , ((double[])pset.SetAcc.Value)[i]
                                                            , ((double[])pset.SetDec.Value)[i]
                                                            , ((double[])pset.SetEndSpeed.Value)[i]);
                        if (!success) { failed = true; break; }
                    }
                }
            }

            if (pset.SetPulseMode.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    // Pulse modes are converted through PulseModeToInt; results above 65535 wrap
                    // on the ushort cast.
                    success = client.SetPulseOutMode(this.ToAxisIndex(i), (ushort)this.PulseModeToInt(((PulseModes[])pset.SetPulseMode.Value)[i]));
                    if (!success) { failed = true; break; }
                }
            }

            if (pset.SetDecStopTime.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    // One double per axis goes to the decelerate-stop time call.
                    success = client.SetDecStopTime(this.ToAxisIndex(i), ((double[])pset.SetDecStopTime.Value)[i]);
                    if (!success) { failed = true; break; }
                }
            }


            // CoordinateNum is read once per download, so a value changed after construction sets
            // how many coordinate systems get vector settings.
            int linercoordnum = this.LinerFeature.CoordinateNum;
            // These loops run over coordinate systems, not axes. The raw index i is sent without
            // ToAxisIndex, and each V array needs at least CoordinateNum entries (2 as set in the
            // constructor).
            if (pset.SetVStartSpeed.Enabled || pset.SetVSpeed.Enabled || pset.SetVAcc.Enabled || pset.SetVDec.Enabled || pset.SetVEndSpeed.Enabled)
            {
                for (i = 0; i < linercoordnum; i++)
                {
                    // The coordinate index is sent as (ushort)i directly. With CoordinateNum 2,
                    // indexes 0 and 1 are written.
                    success = client.SetVectorProfileUnit((ushort)i
                                                        , ((double[])pset.SetVStartSpeed.Value)[i]
                                                        , ((double[])pset.SetVSpeed.Value)[i]
                                                        , ((double[])pset.SetVAcc.Value)[i]
                                                        , ((double[])pset.SetVDec.Value)[i]
                                                        , ((double[])pset.SetVEndSpeed.Value)[i]);
                    if (!success) { failed = true; break; }
                }
            }

            if (pset.SetVSCurve.Enabled)
            {
                for (i = 0; i < linercoordnum; i++)
                {
                    // Gated only on SetVSCurve.Enabled, and independent of the vector profile step
                    // above.
                    success = client.SetVectorSProfile((ushort)i, ((double[])pset.SetVSCurve.Value)[i]);
                    if (!success) { failed = true; break; }
                }
            }

            // Seven map sections follow in a fixed order: ELP, ELN, ORG, EMG, DSTP, ALM, INP. Each
            // is gated only by its own Enabled flag and reads only its own array of
            // AxisIOInMapItem.
            if (pset.SetAxisELPIOMap.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    MotionControllerSetBase.AxisIOInMapItem item = ((MotionControllerSetBase.AxisIOInMapItem[])pset.SetAxisELPIOMap.Value)[i];
                    // The enum goes through int to ushort. Values above 65535 wrap instead of
                    // failing.
                    ushort iotype = (ushort)(int)item.IOMapType;
                    ushort ioindex = (ushort)item.IOMapIndex;
                    // The filter time is passed as a double, unconverted.
                    double iofiltertime = item.IOFilterTime;

                    // The second argument selects the signal: 0 for the ELP map, 1 ELN, 2 ORG, 3
                    // EMG, 4 DSTP, 5 ALM and 7 INP. Code 6 is not sent here. Keep each code paired
                    // with its map.
                    success = client.SetAxisIOMap(this.ToAxisIndex(i),
                                                    0,
                                                    iotype,
                                                    ioindex,
                                                    iofiltertime);
                    if (!success) { failed = true; break; }
                }
            }
            // Same pattern as the ELP map. Only the signal code and the source array differ, and a
            // break ends only this map's loop.
            if (pset.SetAxisELNIOMap.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    MotionControllerSetBase.AxisIOInMapItem item = ((MotionControllerSetBase.AxisIOInMapItem[])pset.SetAxisELNIOMap.Value)[i];
                    ushort iotype = (ushort)(int)item.IOMapType;
                    ushort ioindex = (ushort)item.IOMapIndex;
                    double iofiltertime = item.IOFilterTime;

                    success = client.SetAxisIOMap(this.ToAxisIndex(i),
                                                    1,
                                                    iotype,
                                                    ioindex,
                                                    iofiltertime);
                    if (!success) { failed = true; break; }
                }
            }
            if (pset.SetAxisORGIOMap.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    MotionControllerSetBase.AxisIOInMapItem item = ((MotionControllerSetBase.AxisIOInMapItem[])pset.SetAxisORGIOMap.Value)[i];
                    ushort iotype = (ushort)(int)item.IOMapType;
                    ushort ioindex = (ushort)item.IOMapIndex;
                    double iofiltertime = item.IOFilterTime;

                    success = client.SetAxisIOMap(this.ToAxisIndex(i),
                                                    2,
                                                    iotype,
                                                    ioindex,
                                                    iofiltertime);
                    if (!success) { failed = true; break; }
                }
            }
            // This maps the EMG input per axis. It is separate from the EMG mode step above, which
            // only sets enable and invert.
            if (pset.SetAxisEMGIOMap.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    MotionControllerSetBase.AxisIOInMapItem item = ((MotionControllerSetBase.AxisIOInMapItem[])pset.SetAxisEMGIOMap.Value)[i];
                    ushort iotype = (ushort)(int)item.IOMapType;
                    ushort ioindex = (ushort)item.IOMapIndex;
                    double iofiltertime = item.IOFilterTime;

                    success = client.SetAxisIOMap(this.ToAxisIndex(i),
                                                    3,
                                                    iotype,
                                                    ioindex,
                                                    iofiltertime);
                    if (!success) { failed = true; break; }
                }
            }
            if (pset.SetAxisDSTPIOMap.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    MotionControllerSetBase.AxisIOInMapItem item = ((MotionControllerSetBase.AxisIOInMapItem[])pset.SetAxisDSTPIOMap.Value)[i];
                    ushort iotype = (ushort)(int)item.IOMapType;
                    ushort ioindex = (ushort)item.IOMapIndex;
                    double iofiltertime = item.IOFilterTime;

                    success = client.SetAxisIOMap(this.ToAxisIndex(i),
                                                    4,
                                                    iotype,
                                                    ioindex,
                                                    iofiltertime);
                    if (!success) { failed = true; break; }
                }
            }
            if (pset.SetAxisALMIOMap.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    MotionControllerSetBase.AxisIOInMapItem item = ((MotionControllerSetBase.AxisIOInMapItem[])pset.SetAxisALMIOMap.Value)[i];
                    ushort iotype = (ushort)(int)item.IOMapType;
                    ushort ioindex = (ushort)item.IOMapIndex;
                    double iofiltertime = item.IOFilterTime;

                    success = client.SetAxisIOMap(this.ToAxisIndex(i),
                                                    5,
                                                    iotype,
                                                    ioindex,
                                                    iofiltertime);
                    if (!success) { failed = true; break; }
                }
            }
            // The INP map is sent before the second SetInpMode pass below, so both the map and the
            // final INP mode are in place by the end of the download.
            if (pset.SetAxisINPIOMap.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    MotionControllerSetBase.AxisIOInMapItem item = ((MotionControllerSetBase.AxisIOInMapItem[])pset.SetAxisINPIOMap.Value)[i];
                    ushort iotype = (ushort)(int)item.IOMapType;
                    ushort ioindex = (ushort)item.IOMapIndex;
                    double iofiltertime = item.IOFilterTime;

                    success = client.SetAxisIOMap(this.ToAxisIndex(i),
                                                    7,
                                                    iotype,
                                                    ioindex,
                                                    iofiltertime);
                    if (!success) { failed = true; break; }
                }
            }

            // SetAxisDSTPLogic is read under SetAxisDSTPEnabled's gate, so it must be filled as
            // well.
            if (pset.SetAxisDSTPEnabled.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    // Enable and logic are read per axis and sent together in one call, so they
                    // cannot be set separately in this step.
                    bool dstpenable = ((bool[])pset.SetAxisDSTPEnabled.Value)[i];
                    bool dstplogic = ((bool[])pset.SetAxisDSTPLogic.Value)[i];
                    success = client.SetIODstpMode(this.ToAxisIndex(i), dstpenable, dstplogic);
                    if (!success) { failed = true; break; }
                }
            }

            // SetInpMode was already called at the top of the method. This call comes later, so it
            // is the last INP mode sent for each axis. It also reads SetINPInvert, which must be
            // filled whenever SetINP is enabled.
            if (pset.SetINP.Enabled)
            {
                for (i = 0; i < axisnum; i++)
                {
                    // Here the axis value is the first flag and SetINPInvert the second, while the
                    // first pass sent false and then the value. For example, an axis with SetINP
                    // true and invert false is sent (false, true) first and (true, false) here.
                    success = client.SetInpMode(this.ToAxisIndex(i), ((bool[])pset.SetINP.Value)[i], ((bool[])pset.SetINPInvert.Value)[i]);
                    if (!success) { failed = true; break; }
                }
            }

            // Error does not say which step or axis failed. Success means every attempted call
            // returned true, which includes the case where axisnum is 0 and no per-axis call was
            // made.
            if (failed) return MotionControllerResult.Error;
            return MotionControllerResult.Success;
        }
    }

}
