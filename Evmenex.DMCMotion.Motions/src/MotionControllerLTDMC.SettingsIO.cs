/*
 * Reads the controller's current configuration back into a settings object, moves configuration
 * files to and from the card, and wraps the card's general IO, input counters, per-axis IO
 * signals, position and speed behind MotionControllerResult codes. Nearly every method forwards to
 * Client and maps its bool return to Success or Error. Methods that check IsConnected return
 * NoConnect before contacting the card, and methods with no matching call for a mode or signal
 * return NoSupport. UploadSetting writes into the arrays held by the settings object in place,
 * section by section, and ExportSetting relies on that by refreshing the base settings before
 * saving them. Port-wide IO methods split a bool array into 32-bit words, one port per word.
 */
using System;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// MotionControllerLTDMC
    /// </summary>
    public partial class MotionControllerLTDMC : MotionControllerBase
    {
        /// <summary>
        /// 上传系统参数
        /// </summary>
        /// <param name="motionset">正确类型的参数基类</param>
        /// <returns></returns>
        public override MotionControllerResult UploadSetting(MotionControllerSetBase motionset)
        {
            // A null settings object yields NoSupport. Otherwise the method returns Success after
            // running every section, because a failed read only skips that axis and is never
            // reported to the caller.
            if (motionset == null) return MotionControllerResult.NoSupport;
            else
            {
                // axisnum bounds every per-axis loop below, so each settings array read in those
                // loops must have at least that many elements. The loop index is converted to the
                // card's axis number by ToAxisIndex on every call.
                int axisnum = AxisFeature.AxisNum;
                // The settings are viewed as the LTDMC type. Each section below casts a Value to a
                // typed array and writes into that same array object, so the caller sees the new
                // values without any Value being reassigned.
                MotionControllerSetLTDMC set = motionset as MotionControllerSetLTDMC;
                MotionClientLTDMC client = Client;
                // ret is reused by every call and only decides whether the current axis's values
                // are copied. A failed read leaves that axis's existing entries untouched, so the
                // settings keep whatever they held before.
                bool ret = false;
                #region 系统参数-IO 部分 ==================================

                //------------------------ INP ------------------------
                if (set.SetINP.Enabled)
                {
                    // INP mode and INP invert come from one GetInpMode call per axis. Both arrays
                    // are updated whenever SetINP is enabled, regardless of the SetINPInvert flag.
                    bool[] inp = (bool[])set.SetINP.Value;
                    bool[] inpinvert = (bool[])set.SetINPInvert.Value;
                    bool b_inp = false;
                    bool b_inpinvert = false;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetInpMode(ToAxisIndex(i), ref b_inp, ref b_inpinvert);
                        if (ret)
                        {
                            inp[i] = b_inp;
                            inpinvert[i] = b_inpinvert;
                        }
                    }
                }
                //------------------------ ALM ------------------------        
                if (set.SetALM.Enabled)
                {
                    // As with INP, alarm enable and alarm invert are paired in one GetAlmMode
                    // call. Both arrays are written together when SetALM is enabled.
                    bool[] alm = (bool[])set.SetALM.Value;
                    bool[] alminvert = (bool[])set.SetALMInvert.Value;
                    bool b_alm = false;
                    bool b_alminvert = false;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetAlmMode(ToAxisIndex(i), ref b_alm, ref b_alminvert);
                        if (ret)
                        {
                            alm[i] = b_alm;
                            alminvert[i] = b_alminvert;
                        }
                    }
                }
                //------------------------ EMG ------------------------
                if (SystemFeature.EmgType == MotionControllerEmgTypes.OnlyOne)
                {
                    // With a single emergency-stop input the card is queried once, through the
                    // first axis. The two Values are replaced with the returned bools rather than
                    // filled as arrays.
                    if (set.SetEMGEnabled.Enabled || set.SetEMGInvert.Enabled)
                    {
                        bool b_Enabled = false;
                        bool b_Invert = false;
                        ret = client.GetEMGMode(ToAxisIndex(0), ref b_Enabled, ref b_Invert);
                        if (ret)
                        {
                            set.SetEMGEnabled.Value = b_Enabled;
                            set.SetEMGInvert.Value = b_Invert;
                        }
                    }
                }
                else if (SystemFeature.EmgType == MotionControllerEmgTypes.Axis)
                {
                    if (set.SetAxisEMG.Enabled || set.SetAxisEMGInvert.Enabled)
                    {
                        // In per-axis EMG mode either flag being enabled fills both arrays, since
                        // one GetEMGMode call returns enable and invert together.
                        bool[] SetAxisEMG = (bool[])set.SetAxisEMG.Value;
                        bool[] SetAxisEMGInvert = (bool[])set.SetAxisEMGInvert.Value;
                        bool b_Enabled = false;
                        bool b_Invert = false;
                        for (int i = 0; i < axisnum; i++)
                        {
                            ret = client.GetEMGMode(ToAxisIndex(i), ref b_Enabled, ref b_Invert);
                            if (ret)
                            {
                                SetAxisEMG[i] = b_Enabled;
                                SetAxisEMGInvert[i] = b_Invert;
                            }
                        }
                    }
                }

                //---------------------- EL ------------------------------
                if (set.SetELEnabled.Enabled)
                {
                    // Limit enable, logic and stop behaviour arrive as raw ushort codes and are
                    // translated through the FromInt helpers. All three arrays are written
                    // whenever SetELEnabled is enabled, even if the logic or stop flag is not.
                    MotionControllerELEnableTypes[] enabled = (MotionControllerELEnableTypes[])set.SetELEnabled.Value;
                    MotionControllerELLogicTypes[] logic = (MotionControllerELLogicTypes[])set.SetELLogic.Value;
                    MotionControllerELStopTypes[] stop = (MotionControllerELStopTypes[])set.SetELStop.Value;
                    ushort l_enabled = 0;
                    ushort l_logic = 0;
                    ushort l_stop = 0;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetELMode(ToAxisIndex(i), ref l_enabled, ref l_logic, ref l_stop);
                        if (ret)
                        {
                            enabled[i] = ELEnableTypeFromInt(l_enabled);
                            logic[i] = ELLogicTypeFromInt(l_logic);
                            stop[i] = ELStopTypeFromInt(l_stop);
                        }
                    }
                }

                //---------------------- SOFT EL ------------------------------
                if (set.SetSoftEL.Enabled)
                {
                    bool[] enabled = (bool[])set.SetSoftEL.Value;
                    bool[] encode = (bool[])set.SetSoftELEncode.Value;
                    bool[] stopdec = (bool[])set.SetSoftELDec.Value;
                    double[] fwd = (double[])set.SetSoftELFWD.Value;
                    double[] rev = (double[])set.SetSoftELREV.Value;
                    bool b_enabled = false;
                    bool b_encode = false;
                    bool b_stopdec = false;
                    int fwdvalue = 0;
                    int revvalue = 0;
                    for (int i = 0; i < axisnum; i++)
                    {
                        // GetSoftlimit returns the reverse limit before the forward limit. The
                        // integer limits are widened to double, so reverse -5000 and forward 20000
                        // are stored as -5000.0 and 20000.0.
                        ret = client.GetSoftlimit(ToAxisIndex(i), ref b_enabled, ref b_encode, ref b_stopdec, ref revvalue, ref fwdvalue);
                        if (ret)
                        {
                            enabled[i] = b_enabled;
                            encode[i] = b_encode;
                            fwd[i] = fwdvalue;
                            rev[i] = revvalue;
                            stopdec[i] = b_stopdec;
                        }
                    }

                }

                //---------------------- Encode ------------------------------
                if (set.SetEncodeMode.Enabled)
                {
                    // Counter input modes are read per axis as a ushort code and converted to
                    // EncodeModes by EncodeModeFromInt.
                    EncodeModes[] mode = (EncodeModes[])set.SetEncodeMode.Value;
                    ushort l_mode = 0;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetCounterInmode(ToAxisIndex(i), ref l_mode);
                        if (ret)
                        {
                            mode[i] = EncodeModeFromInt(l_mode);
                        }
                    }
                }

                if (set.SetEncodeReverse.Enabled)
                {

                }

                if (set.SetEncodeZInvert.Enabled)
                {
                    // Unlike the other sections, a failed EZ read ends this loop. With axisnum 4
                    // and a failure on the third axis, entries 0 and 1 are updated while entries 2
                    // and 3 keep their old values.
                    bool[] pzinvert = (bool[])set.SetEncodeZInvert.Value;
                    bool b_pzinvert = false;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetEzMode(ToAxisIndex(i), ref b_pzinvert);
                        if (!ret)
                        {
                            break;
                        }
                        pzinvert[i] = b_pzinvert;
                    }
                }

                //---------------------------ORG-------------------------------
                bool[] home_dir = (bool[])set.SetHomeDir.Value;
                // The homing arrays are taken without checking any Enabled flag. Every axis is
                // queried in the loop below, and every cast here must succeed even when homing is
                // not configured.
                HomeSpeedModes[] home_speed_mode = (HomeSpeedModes[])set.SetHomeSpeedMode.Value;
                HomeModes[] home_mode = (HomeModes[])set.SetHomeMode.Value;
                int[] home_mode_input = (int[])set.SetHomeModeInput.Value;
                bool[] home_invert = (bool[])set.SetHomeInvert.Value;
                PositionSources[] home_latch_source = (PositionSources[])set.SetHomeLatchSource.Value;
                double[] home_low_speed = (double[])set.SetHomeLowSpeed.Value;
                double[] home_high_speed = (double[])set.SetHomeHighSpeed.Value;
                double[] home_acc = (double[])set.SetHomeAcc.Value;
                double[] home_dec = (double[])set.SetHomeDec.Value;

                bool b_homedir = false;
                // The speed mode comes back as a double code. Exactly 0 maps to HomeSpeedModes.One
                // and any other value maps to Two.
                double b_homespeedmode = 0;
                ushort l_homemode = 0;
                bool b_homelogic = false;
                double l_speed = 0;
                double h_speed = 0;
                double Acc = 0;
                double Dec = 0;
                double overPos = 0d;
                bool b_latch = false;
                for (int i = 0; i < axisnum; i++)
                {
                    // 回零参数
                    if (EtherCATFeature.Enabled)
                    {
                        // On EtherCAT the home profile call supplies the raw mode number, stored
                        // unconverted in home_mode_input, plus both speeds and the ramps.
                        // Direction, latch source, pin logic and the home_mode enum are not
                        // touched on this path. overPos is read but not stored.
                        ret = client.NMCGetHomeProfile(ToAxisIndex(i), ref l_homemode, ref l_speed, ref h_speed, ref Acc, ref Dec, ref overPos);
                        if (ret)
                        {
                            home_mode_input[i] = l_homemode;
                            home_high_speed[i] = h_speed;
                            home_low_speed[i] = l_speed;
                            home_acc[i] = Acc;
                            home_dec[i] = Dec;
                        }
                    }
                    else
                    {
                        // Without EtherCAT, direction, speed mode, mode code and latch flag come
                        // from one call. The mode code is converted into the home_mode enum rather
                        // than stored raw.
                        ret = client.GetHomeMode(ToAxisIndex(i), ref b_homedir, ref b_homespeedmode, ref l_homemode, ref b_latch);
                        if (ret)
                        {
                            home_dir[i] = b_homedir;
                            home_mode[i] = HomeModeFromInt(l_homemode);
                            home_speed_mode[i] = b_homespeedmode == 0 ? HomeSpeedModes.One : HomeSpeedModes.Two;
                            // A false latch flag selects the command position as the latch source,
                            // and true selects the actual position.
                            home_latch_source[i] = !b_latch ? PositionSources.Command : PositionSources.Actual;
                        }
                        // 回零引脚逻辑
                        ret = client.GetHomePinLogic(ToAxisIndex(i), ref b_homelogic);
                        // The pin logic flag read just above is stored directly as home_invert,
                        // independently of whether the mode read succeeded.
                        if (ret)
                        {
                            home_invert[i] = b_homelogic;
                        }
                        // 回零运动参数
                        if (set.SetHomeLowSpeed.Enabled || set.SetHomeHighSpeed.Enabled || set.SetHomeAcc.Enabled || set.SetHomeDec.Enabled)
                        {
                            // Homing speeds and ramps are fetched only when at least one of the
                            // four flags is enabled. When fetched, all four arrays are written
                            // together.
                            ret = client.GetHomeProfileUnit(ToAxisIndex(i), ref l_speed, ref h_speed, ref Acc, ref Dec);
                            if (ret)
                            {
                                home_low_speed[i] = l_speed;
                                home_high_speed[i] = h_speed;
                                home_acc[i] = Acc;
                                home_dec[i] = Dec;
                            }
                        }
                    }
                }

                //---------------------------脉冲当量-------------------------------
                if (set.SetEquiv.Enabled)
                {
                    double[] equiv = (double[])set.SetEquiv.Value;
                    double b_value = 0d;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetEquiv(ToAxisIndex(i), ref b_value);
                        if (ret)
                        {
                            equiv[i] = b_value;
                        }
                    }
                }
                //---------------------------反向间隙-------------------------------
                if (set.SetBacklash.Enabled)
                {
                    double[] backlash = (double[])set.SetBacklash.Value;
                    double b_value = 0d;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetBacklashUnit(ToAxisIndex(i), ref b_value);
                        if (ret)
                        {
                            backlash[i] = b_value;
                        }
                    }
                }

                //---------------------------S-Curve-------------------------------
                if (set.SetSCurve.Enabled)
                {
                    double[] scurve = (double[])set.SetSCurve.Value;
                    double b_value = 0d;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetSProfile(ToAxisIndex(i), ref b_value);
                        if (ret)
                        {
                            scurve[i] = b_value;
                        }
                    }
                }


                //------------------------P Mode 轴梯形模式--------------------------------
                double[] sppeed = (double[])set.SetStartSpeed.Value;
                // The single-axis profile arrays are cast unconditionally. The card is queried
                // only when one of the five profile flags is enabled, and then all five arrays are
                // written.
                double[] speed = (double[])set.SetSpeed.Value;
                double[] eppeed = (double[])set.SetEndSpeed.Value;
                double[] acc = (double[])set.SetAcc.Value;
                double[] dec = (double[])set.SetDec.Value;
                double bsspeed = 0d;
                double bspeed = 0d;
                double beppeed = 0d;
                double bacc = 0d;
                double bdec = 0d;
                for (int i = 0; i < axisnum; i++)
                {
                    //---------------------------位置模式速度参数-------------------------------
                    if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
                    {
                        // Pulse positioning is tested first. A controller that supports both modes
                        // reads its profile in pulses here, while GetPosition, SetPosition and
                        // GetSpeed below prefer units.
                        if (set.SetStartSpeed.Enabled || set.SetSpeed.Enabled || set.SetAcc.Enabled || set.SetDec.Enabled || set.SetEndSpeed.Enabled)
                        {
                            // The client returns start speed, speed, acceleration, deceleration
                            // and end speed in that order, which differs from the order the arrays
                            // are declared in.
                            ret = client.GetProfile(ToAxisIndex(i), ref bsspeed, ref bspeed, ref bacc, ref bdec, ref beppeed);
                            if (ret)
                            {
                                sppeed[i] = bsspeed;
                                speed[i] = bspeed;
                                eppeed[i] = beppeed;
                                acc[i] = bacc;
                                dec[i] = bdec;
                            }
                        }

                    }
                    else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
                    {
                        if (set.SetStartSpeed.Enabled || set.SetSpeed.Enabled || set.SetAcc.Enabled || set.SetDec.Enabled || set.SetEndSpeed.Enabled)
                        {
                            ret = client.GetProfileUnit(ToAxisIndex(i), ref bsspeed, ref bspeed, ref bacc, ref bdec, ref beppeed);
                            if (ret)
                            {
                                sppeed[i] = bsspeed;
                                speed[i] = bspeed;
                                eppeed[i] = beppeed;
                                acc[i] = bacc;
                                dec[i] = bdec;
                            }
                        }
                    }
                }
                //---------------------------脉冲模式-----------------------------
                if (set.SetPulseMode.Enabled)
                {
                    PulseModes[] pulseMode = (PulseModes[])set.SetPulseMode.Value;
                    ushort l_pulseMode = 0;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetPulseOutMode(ToAxisIndex(i), ref l_pulseMode);
                        if (ret)
                        {
                            pulseMode[i] = PulseModeFromInt(l_pulseMode);
                        }
                    }
                }
                //--------------------------急停减速时间-------------------------------
                if (set.SetDecStopTime.Enabled)
                {
                    double[] bdecstoptime = (double[])set.SetDecStopTime.Value;
                    double b_value = 0d;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetDecStopTime(ToAxisIndex(i), ref b_value);
                        if (ret)
                        {
                            bdecstoptime[i] = b_value;
                        }
                    }
                }

                //---------------------------直线插补-------------------------------
                int coordinatenum = LinerFeature.CoordinateNum;
                // Interpolation profiles are indexed by coordinate system, 0 to CoordinateNum
                // minus 1. The index is passed directly as ushort rather than through ToAxisIndex.
                // Any one of the five flags causes all five arrays to be filled.
                if (set.SetVStartSpeed.Enabled || set.SetVSpeed.Enabled || set.SetVAcc.Enabled || set.SetVDec.Enabled || set.SetVEndSpeed.Enabled)
                {
                    double[] vsppeed = (double[])set.SetVStartSpeed.Value;
                    double[] vspeed = (double[])set.SetVSpeed.Value;
                    double[] veppeed = (double[])set.SetVEndSpeed.Value;
                    double[] vacc = (double[])set.SetVAcc.Value;
                    double[] vdec = (double[])set.SetVDec.Value;
                    double bvsppeed = 0d;
                    double bvspeed = 0d;
                    double bveppeed = 0d;
                    double bvacc = 0d;
                    double bvdec = 0d;
                    for (int i = 0; i < coordinatenum; i++)
                    {
                        ret = client.GetVectorProfileUnit((ushort)i, ref bvsppeed, ref bvspeed, ref bvacc, ref bvdec, ref bveppeed);
                        if (ret)
                        {
                            vsppeed[i] = bvsppeed;
                            vspeed[i] = bvspeed;
                            veppeed[i] = bveppeed;
                            vacc[i] = bvacc;
                            vdec[i] = bvdec;
                        }
                    }
                }

                //---------------------------直线插补S曲线-------------------------------
                if (set.SetVSCurve.Enabled)
                {
                    // The interpolation S-curve value is read per coordinate system with the same
                    // raw index as the profile above.
                    double[] vscurve = (double[])set.SetVSCurve.Value;
                    double b_value = 0d;
                    for (int i = 0; i < coordinatenum; i++)
                    {
                        ret = client.GetVectorSProfile((ushort)i, ref b_value);
                        if (ret)
                        {
                            vscurve[i] = b_value;
                        }
                    }
                }

                //-----------------------轴选择器EL+输入-------------------------------
                if (set.SetAxisELPIOMap.Enabled)
                {
                    // Each axis-IO mapping section calls GetAxisIOMap with a different signal code
                    // as the second argument: 0 for EL+, 1 for EL-, 2 for ORG, 3 for EMG, 4 for
                    // DSTP, 5 for ALM and 7 for INP. Otherwise the sections are identical.
                    MotionControllerSetBase.AxisIOInMapItem[] items = (MotionControllerSetBase.AxisIOInMapItem[])set.SetAxisELPIOMap.Value;
                    ushort bsource = 0;
                    ushort bvalue = 0;
                    double bflt = 0d;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetAxisIOMap(ToAxisIndex(i), 0, ref bsource, ref bvalue, ref bflt);
                        if (ret)
                        {
                            // The source code is cast straight to AxisIOInMapTypes, so that enum's
                            // numeric values must match the card's source codes. The filter time
                            // is stored as returned.
                            items[i].IOMapType = (MotionControllerSetBase.AxisIOInMapTypes)bsource;
                            items[i].IOMapIndex = bvalue;
                            items[i].IOFilterTime = bflt;
                        }
                    }
                }
                //-----------------------轴选择器EL-输入-------------------------------
                if (set.SetAxisELNIOMap.Enabled)
                {
                    // Same as the EL+ section but with signal code 1.
                    MotionControllerSetBase.AxisIOInMapItem[] items = (MotionControllerSetBase.AxisIOInMapItem[])set.SetAxisELNIOMap.Value;
                    ushort bsource = 0;
                    ushort bvalue = 0;
                    double bflt = 0d;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetAxisIOMap(ToAxisIndex(i), 1, ref bsource, ref bvalue, ref bflt);
                        if (ret)
                        {
                            items[i].IOMapType = (MotionControllerSetBase.AxisIOInMapTypes)bsource;
                            items[i].IOMapIndex = bvalue;
                            items[i].IOFilterTime = bflt;
                        }
                    }
                }
                //-----------------------轴选择器ORG-输入-------------------------------
                if (set.SetAxisORGIOMap.Enabled)
                {
                    // Same as the EL+ section but with signal code 2.
                    MotionControllerSetBase.AxisIOInMapItem[] items = (MotionControllerSetBase.AxisIOInMapItem[])set.SetAxisORGIOMap.Value;
                    ushort bsource = 0;
                    ushort bvalue = 0;
                    double bflt = 0d;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetAxisIOMap(ToAxisIndex(i), 2, ref bsource, ref bvalue, ref bflt);
                        if (ret)
                        {
                            items[i].IOMapType = (MotionControllerSetBase.AxisIOInMapTypes)bsource;
                            items[i].IOMapIndex = bvalue;
                            items[i].IOFilterTime = bflt;
                        }
                    }
                }
                //-----------------------轴选择器EMG-输入-------------------------------
                if (set.SetAxisEMGIOMap.Enabled)
                {
                    // Same as the EL+ section but with signal code 3.
                    MotionControllerSetBase.AxisIOInMapItem[] items = (MotionControllerSetBase.AxisIOInMapItem[])set.SetAxisEMGIOMap.Value;
                    ushort bsource = 0;
                    ushort bvalue = 0;
                    double bflt = 0d;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetAxisIOMap(ToAxisIndex(i), 3, ref bsource, ref bvalue, ref bflt);
                        if (ret)
                        {
                            items[i].IOMapType = (MotionControllerSetBase.AxisIOInMapTypes)bsource;
                            items[i].IOMapIndex = bvalue;
                            items[i].IOFilterTime = bflt;
                        }
                    }
                }
                //-----------------------轴选择器DSTP-输入-------------------------------
                if (set.SetAxisDSTPIOMap.Enabled)
                {
                    // Same as the EL+ section but with signal code 4.
                    MotionControllerSetBase.AxisIOInMapItem[] items = (MotionControllerSetBase.AxisIOInMapItem[])set.SetAxisDSTPIOMap.Value;
                    ushort bsource = 0;
                    ushort bvalue = 0;
                    double bflt = 0d;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetAxisIOMap(ToAxisIndex(i), 4, ref bsource, ref bvalue, ref bflt);
                        if (ret)
                        {
                            items[i].IOMapType = (MotionControllerSetBase.AxisIOInMapTypes)bsource;
                            items[i].IOMapIndex = bvalue;
                            items[i].IOFilterTime = bflt;
                        }
                    }
                }
                //-----------------------轴选择器ALM-输入-------------------------------
                if (set.SetAxisALMIOMap.Enabled)
                {
                    // Same as the EL+ section but with signal code 5.
                    MotionControllerSetBase.AxisIOInMapItem[] items = (MotionControllerSetBase.AxisIOInMapItem[])set.SetAxisALMIOMap.Value;
                    ushort bsource = 0;
                    ushort bvalue = 0;
                    double bflt = 0d;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetAxisIOMap(ToAxisIndex(i), 5, ref bsource, ref bvalue, ref bflt);
                        if (ret)
                        {
                            items[i].IOMapType = (MotionControllerSetBase.AxisIOInMapTypes)bsource;
                            items[i].IOMapIndex = bvalue;
                            items[i].IOFilterTime = bflt;
                        }
                    }
                }
                //-----------------------轴选择器INP-输入-------------------------------
                if (set.SetAxisINPIOMap.Enabled)
                {
                    // Same as the EL+ section but with signal code 7.
                    MotionControllerSetBase.AxisIOInMapItem[] items = (MotionControllerSetBase.AxisIOInMapItem[])set.SetAxisINPIOMap.Value;
                    ushort bsource = 0;
                    ushort bvalue = 0;
                    double bflt = 0d;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetAxisIOMap(ToAxisIndex(i), 7, ref bsource, ref bvalue, ref bflt);
                        if (ret)
                        {
                            items[i].IOMapType = (MotionControllerSetBase.AxisIOInMapTypes)bsource;
                            items[i].IOMapIndex = bvalue;
                            items[i].IOFilterTime = bflt;
                        }
                    }
                }

                //-----------------------轴选择器DSTP-IO减速停-------------------------------
                if (set.SetAxisDSTPEnabled.Enabled)
                {
                    // IO decelerate-stop enable and its input logic come from one GetIODstpMode
                    // call. Both arrays are written when SetAxisDSTPEnabled is enabled, regardless
                    // of the logic flag.
                    bool[] setAxisDSTPEnabled = (bool[])set.SetAxisDSTPEnabled.Value;
                    bool[] setAxisDSTPLogic = (bool[])set.SetAxisDSTPLogic.Value;
                    bool bEnabled = false;
                    bool bLogic = false;
                    for (int i = 0; i < axisnum; i++)
                    {
                        ret = client.GetIODstpMode(ToAxisIndex(i), ref bEnabled, ref bLogic);
                        if (ret)
                        {
                            setAxisDSTPEnabled[i] = bEnabled;
                            setAxisDSTPLogic[i] = bLogic;
                        }
                    }
                }



                #endregion

                // Reached after every section regardless of per-axis failures, so Success here
                // only means a non-null settings object was processed.
                return MotionControllerResult.Success;
            }
        }
        /// <summary>
        /// 导入配置文件【上传到卡后运行】
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public override MotionControllerResult ImportSetting(string path)
        {
            bool ret = false;
            // The path is passed to the card's configuration download. No connection check is made
            // first, so any failure surfaces only as Error.
            ret = Client.DownloadConfigfile(path);
            if (ret)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        /// <summary>
        /// 导出配置文件【上传到卡成功后进行导出】
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public override MotionControllerResult ExportSetting(string path)
        {
            // UploadSetting refreshes base.MotionControllerSet in place before it is written, so
            // the file holds the card's values for each enabled section. Its result is ignored,
            // and Success is returned unless SaveIni throws.
            UploadSetting(base.MotionControllerSet);
            base.MotionControllerSet.SaveIni(path);
            return MotionControllerResult.Success;
        }
        /// <summary>
        /// 主板上的IO输入【InPutBits + CANIOInNum】
        /// </summary>
        /// <param name="io"></param>
        /// <param name="status"></param>
        /// <returns></returns>
        public override MotionControllerResult ReadIOIn(int io, ref bool status)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            else
            {
                // The channel number is passed as ushort straight to the card, covering both
                // on-board and extended inputs in one numbering.
                bool ret = false;
                short temp = 0;
                // 【硬件选择】【卡IO隔离】
                ret = Client.ReadInbit((ushort)io, ref temp);
                if (ret)
                {
                    // Any nonzero level read from the card is reported as true.
                    status = temp == 0 ? false : true;
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
        }
        /// <summary>
        /// 主板上的IO输入【InPutBits + CANIOInNum】
        /// </summary>
        /// <param name="status">status元素数量不能小于CanIOInNum</param>
        /// <returns></returns>
        public override MotionControllerResult ReadIOIn(bool[] status)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            else
            {
                // 读取卡输入信号【CANIOInNum】
                UInt32 value;
                bool ret = false;
                // Up to 32 inputs fit in one port word, so a single read of port 0 is converted
                // into the whole array.
                if (status.Length <= 32)
                {
                    value = 0;
                    ret = Client.ReadInport(0, ref value);
                    if (ret)
                    {
                        UIntToBoolArray(value, status);
                        return MotionControllerResult.Success;
                    }
                    else
                    {
                        return MotionControllerResult.Error;
                    }
                }
                else
                {
                    // 读取卡上输入信号【InPutBits】
                    int times = status.Length / 32;
                    // Larger arrays are filled one 32-bit port per full block. For 40 inputs,
                    // times is 1, so port 0 fills status[0..31], and the remaining 8 come from
                    // port 1 below.
                    for (int i = 0; i < times; i++)
                    {
                        value = 0;
                        ret = Client.ReadInport((ushort)i, ref value);
                        if (ret)
                        {
                            // A fresh 32-element buffer gets exactly one word converted per port.
                            // It is then copied into its slice of status, and a failed port read
                            // returns Error with earlier blocks already written.
                            bool[] tempStatus = new bool[32];
                            UIntToBoolArray(value, tempStatus);
                            for (int j = 0; j < 32; j++)
                            {
                                status[i * 32 + j] = tempStatus[j];
                            }
                        }
                        else
                        {
                            return MotionControllerResult.Error;
                        }
                    }
                    // The remainder counts leftover inputs. With 40 inputs it is 8, so port 1 is
                    // read, converted into an 8-element buffer, and copied to status[32..39]. When
                    // the length is an exact multiple of 32, no extra port is read.
                    int length = status.Length % 32;
                    if (length > 0)
                    {
                        value = 0;
                        ret = Client.ReadInport((ushort)times, ref value);
                        if (ret)
                        {
                            bool[] tempStatus = new bool[length];
                            UIntToBoolArray((UInt32)value, tempStatus);
                            for (int j = 0; j < length; j++)
                            {
                                status[times * 32 + j] = tempStatus[j];
                            }
                        }
                        else
                        {
                            return MotionControllerResult.Error;
                        }
                    }
                    return MotionControllerResult.Success;
                }
            }
        }
        /// <summary>
        /// 主板上的IO输出【OutPutBits + CANIOOutNum】
        /// </summary>
        /// <param name="io"></param>
        /// <param name="status"></param>
        /// <returns></returns>
        public override MotionControllerResult ReadIOOut(int io, ref bool status)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            else
            {
                // Reads one output channel's current state from the card. Channel numbering is the
                // same as in WriteIOOut.
                bool ret = false;
                short temp = 0;
                // 【硬件选择】【卡IO隔离】
                ret = Client.ReadOutbit((ushort)io, ref temp);
                if (ret)
                {
                    // Any nonzero level is reported as true.
                    status = temp == 0 ? false : true;
                    return MotionControllerResult.Success;
                }
                else
                {
                    return MotionControllerResult.Error;
                }
            }
        }
        /// <summary>
        /// 主板上的IO输出【OutPutBits + CANIOOutNum】
        /// </summary>
        /// <param name="status"></param>
        /// <returns></returns>
        public override MotionControllerResult ReadIOOut(bool[] status)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            else
            {
                // 读取卡输出信号【CANIOOutNum】
                UInt32 value;
                bool ret = false;
                // Up to 32 outputs are read from port 0 in one word and converted straight into
                // the caller's array.
                if (status.Length <= 32)
                {
                    value = 0;
                    ret = Client.ReadOutport(0, ref value);
                    if (ret)
                    {
                        UIntToBoolArray(value, status);
                        return MotionControllerResult.Success;
                    }
                    else
                    {
                        return MotionControllerResult.Error;
                    }
                }
                else
                {
                    // 读取卡上输出信号【OutPutBits】
                    int times = status.Length / 32;
                    // Full 32-output blocks are read from ports 0, 1 and so on. For 70 outputs,
                    // ports 0 and 1 fill status[0..63], and port 2 below supplies the last 6. A
                    // failed read returns Error at once.
                    for (int i = 0; i < times; i++)
                    {
                        value = 0;
                        ret = Client.ReadOutport((ushort)i, ref value);
                        if (ret)
                        {
                            bool[] tempStatus = new bool[32];
                            UIntToBoolArray(value, tempStatus);
                            for (int j = 0; j < 32; j++)
                            {
                                status[i * 32 + j] = tempStatus[j];
                            }
                        }
                        else
                        {
                            return MotionControllerResult.Error;
                        }
                    }
                    // Leftover outputs, when the length is not a multiple of 32, come from the
                    // next port and fill only the final partial slice.
                    int length = status.Length % 32;
                    if (length > 0)
                    {
                        value = 0;
                        ret = Client.ReadOutport((ushort)times, ref value);
                        if (ret)
                        {
                            bool[] tempStatus = new bool[length];
                            UIntToBoolArray((UInt32)value, tempStatus);
                            for (int j = 0; j < length; j++)
                            {
                                status[times * 32 + j] = tempStatus[j];
                            }
                        }
                        else
                        {
                            return MotionControllerResult.Error;
                        }
                    }
                    return MotionControllerResult.Success;
                }
            }
        }
        /// <summary>
        /// 主板上的IO输出【OutPutBits + CANIOOutNum】
        /// </summary>
        /// <param name="io"></param>
        /// <param name="status"></param>
        /// <returns></returns>
        public override MotionControllerResult WriteIOOut(int io, bool status)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            else
            {
                // true is written to the channel as 1 and false as 0.
                bool ret = false;
                // 【硬件选择】【卡IO隔离】
                ret = Client.WriteOutbit((ushort)io, (ushort)(status ? 1 : 0));
                if (ret)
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
        /// 主板上的IO输出【OutPutBits + CANIOOutNum】
        /// </summary>
        /// <param name="status"></param>
        /// <returns></returns>
        public override MotionControllerResult WriteIOOut(bool[] status)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            else
            {
                // 写入卡输出信号【OutPutBits】
                UInt32 value = 0;
                bool ret = false;
                // Up to 32 outputs are packed into one word and written to port 0.
                if (status.Length <= 32)
                {
                    BoolArrayToUInt(status, ref value);
                    ret = Client.WriteOutport(0, value);
                    if (ret)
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
                    value = 0;
                    int times = status.Length / 32;
                    // Each full block of 32 is copied into its own buffer, packed and written to
                    // port i. A failed write returns Error at once, after earlier ports have
                    // already changed on the card.
                    for (int i = 0; i < times; i++)
                    {
                        bool[] tempStatus = new bool[32];
                        for (int j = 0; j < tempStatus.Length; j++)
                        {
                            tempStatus[j] = status[i * 32 + j];
                        }
                        BoolArrayToUInt(tempStatus, ref value);
                        ret = Client.WriteOutport((ushort)i, value);
                        if (!ret)
                        {
                            return MotionControllerResult.Error;
                        }
                    }
                    // For 70 outputs, times is 2, so ports 0 and 1 are written above, and the 6
                    // remaining values status[64..69] are packed into port 2. value is cleared
                    // before the tail is packed.
                    int length = status.Length % 32;
                    if (length > 0)
                    {
                        bool[] tempStatus = new bool[length];
                        for (int j = 0; j < tempStatus.Length; j++)
                        {
                            tempStatus[j] = status[times * 32 + j];
                        }
                        value = 0;
                        BoolArrayToUInt(tempStatus, ref value);
                        ret = Client.WriteOutport((ushort)times, value);
                        if (!ret)
                        {
                            return MotionControllerResult.Error;
                        }
                    }
                    return MotionControllerResult.Success;
                }
            }
        }
        public override MotionControllerResult ReverseIOOut(int io,double time)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            else
            {
                // Forwards the channel and time to ReverseOutbit. How time is applied is
                // determined by that client call.
                bool ret = false;
                ret = Client.ReverseOutbit((ushort)io, time);
                if (ret)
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
        /// 【掉卡】
        /// 主板上的IO输入计数模式模式设置【备注：高速输入】
        /// </summary>
        /// <param name="io">输入通道编号</param>
        /// <param name="mode">计数方式</param>
        /// <param name="filter">滤波持续时间</param>
        /// <returns></returns>
        public override MotionControllerResult IOCountSetMode(int io, IOCountModes mode, double filter)
        {
            bool ret = false;
            ushort tempMode = 0;
            // Disable, RisingEdge and FallingEdge map to codes 0, 1 and 2. Any other mode leaves
            // the code at 0. No connection check is made before the card is called.
            switch (mode)
            {
                case IOCountModes.Disable:
                    tempMode = 0;
                    break;
                case IOCountModes.RisingEdge:
                    tempMode = 1;
                    break;
                case IOCountModes.FallingEdge:
                    tempMode = 2;
                    break;
            }
            ret = Client.SetIoCountMode((ushort)io, tempMode, filter);
            if (ret)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        /// <summary>
        /// 【掉卡】
        /// 主板上的IO输入计数模式读取【备注：高速输入】
        /// </summary>
        /// <param name="io">输入通道编号</param>
        /// <param name="mode">计数方式</param>
        /// <param name="filter">滤波持续时间</param>
        /// <returns></returns>
        public override MotionControllerResult IOCountGetMode(int io, ref IOCountModes mode, ref double filter)
        {
            bool ret = false;
            ushort tempMode = 0;
            ret = Client.GetIoCountMode((ushort)io, ref tempMode, ref filter);
            if (ret)
            {
                // Codes other than 0, 1 and 2 leave mode as the caller passed it while still
                // returning Success. filter is written by the client call directly.
                switch (tempMode)
                {
                    case 0:
                        mode = IOCountModes.Disable;
                        break;
                    case 1:
                        mode = IOCountModes.RisingEdge;
                        break;
                    case 2:
                        mode = IOCountModes.FallingEdge;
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
        /// 【掉卡】
        /// 主板上的IO输入写入相应计数通道值
        /// </summary>
        /// <param name="io"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public override MotionControllerResult IOCountSetValue(int io, int value)
        {
            bool ret = false;
            // The int is reinterpreted as uint, so in the default unchecked context -1 would be
            // sent as 4294967295.
            ret = Client.SetIoCountValue((ushort)io, (uint)value);
            if (ret)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        /// <summary>
        /// 【掉卡】
        /// 主板上的IO输入读取相应计数通道值
        /// </summary>
        /// <param name="io"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public override MotionControllerResult IOCountGetValue(int io, ref int value)
        {
            bool ret = false;
            uint temp = 0;
            ret = Client.GetIoCountValue((ushort)io, ref temp);
            if (ret)
            {
                // Counts above int.MaxValue come back negative in the default unchecked context,
                // for example 4294967295 becomes -1.
                value = (int)temp;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult ReadAxisIOIn(int axis, MotionControllerBase.AxisIOInStatus status)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            // The axis status word is read once, and each flag is then set on the caller's status
            // object. On a failed read the object is left unchanged.
            bool ret = false;
            uint iostatus = 0u;
            ret = Client.AxisIoStatus((ushort)axis, ref iostatus);
            if (ret)
            {
                //0位：ALM 信号 
                //1位：ELP 信号 
                //2 位：ELN 信号 
                //3 位：EMG 信号 
                //4 位：ORG 信号 
                //5 位：保留 
                //6 位：SLP 信号 
                //7 位：SLN 信号 
                //8 位：INP 信号 
                //9 位：EZ 信号 
                //10 位：RDY 信号 
                //11 位：DSTP 信号
                status.ALM = (iostatus & 1u) == 1u;
                // Each flag is a single bit test. For iostatus 261, which is 256 + 4 + 1, ALM, ELN
                // and INP are true and every other flag is false.
                status.ELP = (iostatus & 2u) == 2u;
                status.ELN = (iostatus & 4u) == 4u;
                status.EMG = (iostatus & 8u) == 8u;
                status.ORG = (iostatus & 16u) == 16u;

                // Bit 5, value 32, is not mapped to any field, so the mask jumps from 16 to 64.
                status.SLP = (iostatus & 64u) == 64u;
                status.SLN = (iostatus & 128u) == 128u;
                status.INP = (iostatus & 256u) == 256u;
                status.EZ = (iostatus & 512u) == 512u;
                status.RDY = (iostatus & 1024u) == 1024u;
                status.DSTP = (iostatus & 2048u) == 2048u;

                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult ReadAxisIOOut(int axis, MotionControllerAxisIOOutStatusTypes type, ref bool state)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            bool ret = false;
            short b_state = 0;
            // Only ERC and SEVON have a matching read. Every other type returns NoSupport before
            // the card is contacted.
            switch (type)
            {
                //【标准CMD命令】ERC 控制输出——参照伺服驱动器手册
                case MotionControllerAxisIOOutStatusTypes.ERC:
                    ret = Client.ReadErcPin((ushort)axis, ref b_state);
                    break;
                //【标准CMD命令】读取伺服ON信号开关状态
                case MotionControllerAxisIOOutStatusTypes.SEVON:
                    ret = Client.GetSevon((ushort)axis, ref b_state);
                    break;
                default:
                    return MotionControllerResult.NoSupport;
            }
            if (ret)
            {
                // Any nonzero pin state is reported as true.
                state = b_state == 0 ? false : true;
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult WriteAxisIOOut(int axis, MotionControllerAxisIOOutStatusTypes type, bool state)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            bool ret = false;
            // true is sent as 1 and false as 0. As in the read, only ERC and SEVON are supported,
            // and any other type returns NoSupport.
            ushort b_state = (ushort)(state ? 1 : 0);
            switch (type)
            {
                //【标准CMD命令】ERC 控制输出——参照伺服驱动器手册
                case MotionControllerAxisIOOutStatusTypes.ERC:
                    ret = Client.WriteErcPin((ushort)axis, b_state);
                    break;
                //【标准CMD命令】设置伺服ON信号开关状态
                case MotionControllerAxisIOOutStatusTypes.SEVON:
                    ret = Client.SetSevon((ushort)axis, b_state);
                    break;
                default:
                    return MotionControllerResult.NoSupport;
            }
            if (ret)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult GetPosition(int axis, ref double pos)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            bool ret = false;
            // Unit positioning takes priority over pulse. In pulse mode the count is read as an
            // int and widened to double. With neither mode supported, the method returns
            // NoSupport.
            if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
            {
                ret = Client.GetPositionUnit((ushort)axis, ref pos);
            }
            else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
            {
                int p = 0;
                ret = Client.GetPosition((ushort)axis, ref p);
                pos = p;
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
            if (ret)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult SetPosition(int axis, double pos)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            bool ret = false;
            if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
            {
                ret = Client.SetPositionUnit((ushort)axis, pos);
            }
            else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
            {
                // In pulse mode the int cast truncates toward zero, so 12.7 is set as 12 and -3.9
                // as -3.
                ret = Client.SetPosition((ushort)axis, (int)pos);
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
            if (ret)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult GetSpeed(int axis, ref double speed)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            bool ret = false;
            // Uses the same mode priority as GetPosition. Both paths deliver the speed as a double
            // directly into the caller's variable.
            if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
            {
                ret = Client.ReadCurrentSpeedUnit((ushort)axis, ref speed);
            }
            else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
            {
                ret = Client.ReadCurrentSpeed((ushort)axis, ref speed);
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
            if (ret)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
        public override MotionControllerResult GetSpeed(double[] speed)
        {
            if (!IsConnected) return MotionControllerResult.NoConnect;
            bool ret = false;
            if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
            {
                // speed.Length decides how many axes are read, and the array index is used as the
                // axis number directly. A failed read leaves that element unchanged.
                for (int i = 0; i < speed.Length; i++)
                {
                    double spd = 0;
                    ret = Client.ReadCurrentSpeedUnit((ushort)i, ref spd);
                    if (ret)
                    {
                        speed[i] = spd;
                    }
                }
            }
            else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
            {
                for (int i = 0; i < speed.Length; i++)
                {
                    double spd = 0;
                    ret = Client.ReadCurrentSpeed((ushort)i, ref spd);
                    if (ret)
                    {
                        speed[i] = spd;
                    }
                }
            }
            else
            {
                return MotionControllerResult.NoSupport;
            }
            // The result reflects only the last axis read, because ret is overwritten each pass.
            // Earlier failures do not change the outcome. An empty array returns Error, since ret
            // is never set.
            if (ret)
            {
                return MotionControllerResult.Success;
            }
            else
            {
                return MotionControllerResult.Error;
            }
        }
    }
}
