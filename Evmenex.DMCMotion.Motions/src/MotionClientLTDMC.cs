/*
 * Wraps the static LTDMC native calls for one motion card. Instance methods bind to the card
 * number given to the constructor; three static helpers initialise boards, list the cards and read
 * a release string before any instance exists. Most wrappers forward their arguments and turn bool
 * or int parameters into the ushort codes the library takes. They pass the library name, return
 * code and an argument array to OutputMethodCall from the base class, and return what IsOk judges
 * of the code. Reads whose library result is the value itself copy it to the ref parameter and
 * return true with no status check. Many polling reads report only on failure, while setters
 * report every call.
 */
using System;
using System.Linq;
using System.Text;
using Evmenex.DMCMotion.Util;
using DY.Core;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// 运动控制卡动态库调用封装类
    /// </summary>
    public class MotionClientLTDMC : MotionClientBase
    {

        /// <summary>
        /// Card number the constructor stores. Most instance wrappers pass it as the first library
        /// argument, so one instance addresses one card. BoardReset, GetCardLibVersion,
        /// SetDebugMode and GetDebugMode do not pass it.
        /// </summary>
        private ushort _CardId = 0;
        /// <summary>
        /// The id is not checked against GetCardList. An id with no card behind it shows up only as
        /// failure codes from later calls.
        /// </summary>
        public MotionClientLTDMC(ushort cardid)
        {
            this._CardId = cardid;
        }

        /// <summary>
        /// Tries the general init first. A result of zero or below counts as failure and brings in
        /// the 8801 init as a fallback. Only the fallback sits in try/catch, so any exception from
        /// it becomes result 0 and false, while an exception from the first call propagates.
        /// Example: first returns 0 and the fallback returns 1, giving true. If the first returns
        /// 2, the fallback is skipped and the result is true.
        /// </summary>
        public static bool BoardInit()
        {
            short result = LTDMC.dmc_board_init();
            // The second argument is true exactly when the result is zero or below, so the message
            // is flagged by the same test that chooses the fallback.
            MotionControllerContext.OutputMessage(String.Format("dmc_board_init()={0}", result), result <= 0);
            if (result <= 0)
            {
                try
                {
                    result = LTDMC.dmc8801_board_init();
                    MotionControllerContext.OutputMessage(String.Format("dmc8801_board_init()={0}", result), result <= 0);
                }
                catch (Exception)
                {
                    // Forcing 0 makes the final test fail, so a throwing fallback reads as a plain
                    // false to the caller.
                    result = 0;
                }
            }
            // Here success is a positive result, not the zero-means-success rule that GetCardList
            // and GetReleaseVersion apply.
            return result > 0;
        }
        /// <summary>
        /// Lists the cards the library reports. On success the ref arrays are replaced with arrays
        /// trimmed to the reported count. On a nonzero result nothing is assigned, so num and both
        /// arrays keep the caller's values.
        /// </summary>
        public static bool GetCardList(ref int num, ref uint[] cardtypelist, ref ushort[] cardidlist)
        {
            ushort cardcnt = 0;
            // Both scratch buffers hold eight entries, and the library fills them in order. Only
            // the first cardcnt slots are read afterwards.
            uint[] typelist = new uint[8];
            ushort[] idlist = new ushort[8];
            short result = LTDMC.dmc_get_CardInfList(ref cardcnt, typelist, idlist);
            StringBuilder logbuilder = new StringBuilder();
            // Builds a message such as "dmc_get_CardInfList(2,[A1,B2,],[0,1,])=0" for two cards.
            // The type codes print in uppercase hex and the ids in decimal, each followed by a
            // comma, including the last.
            logbuilder.AppendFormat("dmc_get_CardInfList({0},", cardcnt);
            logbuilder.Append("[");
            for (int i = 0; i < cardcnt; i++)
            {
                logbuilder.AppendFormat("{0},", typelist[i].ToString("X"));
            }
            logbuilder.Append("],");
            logbuilder.Append("[");
            for (int i = 0; i < cardcnt; i++)
            {
                logbuilder.AppendFormat("{0},", idlist[i].ToString());
            }
            logbuilder.Append("]");
            logbuilder.AppendFormat(")={0}", result);
            // The failure flag is result != 0, which matches the success branch below.
            MotionControllerContext.OutputMessage(logbuilder.ToString(), result != 0);
            // With cardcnt 2, new arrays of length 2 get typelist[0..1] and idlist[0..1], and num
            // becomes 2. A count of 0 yields empty arrays and still returns true.
            if (result == 0)
            {
                num = cardcnt;
                cardtypelist = new uint[num];
                cardidlist = new ushort[num];
                for (int i = 0; i < num; i++)
                {
                    cardtypelist[i] = typelist[i];
                    cardidlist[i] = idlist[i];
                }
                return true;
            }
            return false;
        }
        /// <summary>
        /// Static form of the version read. It takes an int card id and casts it to ushort, so it
        /// can run before an instance exists.
        /// </summary>
        public static bool GetReleaseVersion(int cardid, ref string version)
        {
            // 1024 bytes is the fixed space handed to the library. Whatever it writes is decoded
            // as UTF-8 from the whole buffer, unused zero bytes included.
            byte[] byteversion = new byte[1024];
            short result = LTDMC.dmc_get_release_version((ushort)cardid, byteversion);
            version = System.Text.Encoding.UTF8.GetString(byteversion);
            // The zero bytes decode to U+0000 characters, and Trim removes them from both ends.
            // Example: "V1.2" followed by 1020 zero bytes becomes "V1.2". Zeros between text
            // characters would remain.
            version = version.Trim('\0');
            var builder = new StringBuilder();
            builder.AppendFormat("dmc_get_release_version({0},", cardid);
            builder.AppendFormat("{0}", version);
            builder.AppendFormat(")={0}", result);
            MotionControllerContext.OutputMessage(builder.ToString(), result != 0);
            // Success here is a literal result of 0, while the instance overload relies on IsOk.
            return result == 0;
        }

        /// <summary>
        /// Exactly three return codes, 258, 3 and 10, count as timeouts. Every other value,
        /// including 0, returns false. CheckTimeout relies on this override.
        /// </summary>
        protected override bool IsTimeoutCode(int code)
        {
            if (code == 258 || code == 3 || code == 10)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Reports true for a lost or absent link. When not connected it answers true at once
        /// without touching the library.
        /// </summary>
        public override bool CheckTimeout()
        {
            if (!IsConnected) return true;

            uint firmid = 0;
            uint subfirmid = 0;

            // The soft-version query serves only as a probe. firmid and subfirmid are discarded,
            // and only the return code matters.
            short result = LTDMC.dmc_get_card_soft_version(this._CardId, ref firmid, ref subfirmid);

            if (IsTimeoutCode(result))
            {
                // The call is reported only on a timeout, under the label "timeoutcheck" rather
                // than the library name, with just the card id in the argument array.
                OutputMethodCall("timeoutcheck", result,new object[] { this._CardId });
                return true;
            }
            return false;
        }
        #region 基础信息
        /// <summary>
        /// SoftReset and ColdReset differ only in the library entry they call; ColdReset calls
        /// dmc_cool_reset. Both report every call and return IsOk of the code.
        /// </summary>
        public bool SoftReset()
        {
            short result = LTDMC.dmc_soft_reset(this._CardId);
            OutputMethodCall("dmc_soft_reset", result, new object[] { this._CardId });
            return IsOk(result);
        }
        public bool ColdReset()
        {
            short result = LTDMC.dmc_cool_reset(this._CardId);
            OutputMethodCall("dmc_cool_reset", result, new object[] { this._CardId });
            return IsOk(result);
        }
        public bool BoardReset()
        {
            // No card id is passed to the library, so the reset is not tied to this instance's
            // card. The empty argument array reflects that.
            short result = LTDMC.dmc_board_reset();
            OutputMethodCall("dmc_board_reset", result, new object[] { });
            return IsOk(result);
        }
        public bool GetCardVersion(ref uint version)
        {
            short result = LTDMC.dmc_get_card_version(this._CardId, ref version);
            // The report happens after the call, so the array shows the version the library wrote.
            // The uint is boxed at that point as a snapshot.
            OutputMethodCall("dmc_get_card_version", result, new object[] { this._CardId, version });
            return IsOk(result);
        }
        public bool GetCardSoftVersion(ref uint firmid, ref uint subfirmid)
        {
            short result = LTDMC.dmc_get_card_soft_version(this._CardId, ref firmid, ref subfirmid);
            OutputMethodCall("dmc_get_card_soft_version", result, new object[] { this._CardId, firmid, subfirmid });
            return IsOk(result);
        }
        public bool GetCardLibVersion(ref uint version)
        {
            // The library version query takes no card id. The report carries only the version that
            // came back.
            short result = LTDMC.dmc_get_card_lib_version(ref version);
            OutputMethodCall("dmc_get_card_lib_version", result, new object[] { version });
            return IsOk(result);
        }
        /// <summary>
        /// Same buffer size, UTF-8 decode and NUL trim as the static overload. Success is judged by
        /// IsOk, and the trimmed string is reported.
        /// </summary>
        public bool GetReleaseVersion(ref string version)
        {
            byte[] byteversion = new byte[1024];
            short result = LTDMC.dmc_get_release_version(this._CardId, byteversion);
            version = System.Text.Encoding.UTF8.GetString(byteversion);
            version = version.Trim('\0');
            OutputMethodCall("dmc_get_release_version", result, new object[] { this._CardId, version });
            return IsOk(result);
        }
        public bool GetTotalAxisNum(ref uint num)
        {
            short result = LTDMC.dmc_get_total_axes(this._CardId, ref num);
            OutputMethodCall("dmc_get_total_axes", result, new object[] { this._CardId, num });
            return IsOk(result);
        }
        /// <summary>
        /// The library writes ushort counts. These are widened to int and copied to the refs only
        /// on success, so a failed call leaves innum and outnum untouched.
        /// </summary>
        public bool GetTotalIONum(ref int innum, ref int outnum)
        {
            ushort numIn = 0;
            ushort numOut = 0;
            short result = LTDMC.dmc_get_total_ionum(this._CardId, ref numIn, ref  numOut);
            OutputMethodCall("dmc_get_total_ionum", result, new object[] { this._CardId,numIn,numOut });
            if (IsOk(result))
            {
                innum = numIn;
                outnum = numOut;
                return true;
            }
            return false;
        }
        /// <summary>
        /// Maps an axis signal of type IoType to a source given by MapIoType and MapIoIndex, with a
        /// filter time. The getter below looks the mapping up by the same Axis and IoType pair.
        /// </summary>
        public bool SetAxisIOMap(ushort Axis, ushort IoType, ushort MapIoType, ushort MapIoIndex, Double Filter)
        {
            short result = LTDMC.dmc_set_axis_io_map(this._CardId, Axis, IoType, MapIoType, MapIoIndex, Filter);
            OutputMethodCall("dmc_set_axis_io_map", result, new object[] { this._CardId, Axis, IoType, MapIoType, MapIoIndex, Filter });
            return IsOk(result);
        }
        /// <summary>
        /// Axis and IoType are inputs. The three ref values are written by the library and reported
        /// after the call.
        /// </summary>
        public bool GetAxisIOMap(ushort Axis, ushort IoType, ref ushort MapIoType, ref ushort MapIoIndex, ref Double Filter)
        {
            short result = LTDMC.dmc_get_axis_io_map(this._CardId, Axis, IoType, ref MapIoType, ref MapIoIndex, ref Filter);
            OutputMethodCall("dmc_get_axis_io_map", result, new object[] { this._CardId, Axis, IoType, MapIoType, MapIoIndex, Filter });
            return IsOk(result);
        }
        public bool SetSpecialInputFilter(Double Filter)
        {
            short result = LTDMC.dmc_set_special_input_filter(this._CardId, Filter);
            OutputMethodCall("dmc_set_special_input_filter", result, new object[] { this._CardId, Filter });
            return IsOk(result);
        }
        /// <summary>
        /// Virtual-input counterpart of the axis map, keyed by Bitno instead of an axis and signal
        /// type.
        /// </summary>
        public bool SetIoMapVirtual(ushort Bitno, ushort MapIoType, ushort MapIoIndex, Double Filter)
        {
            short result = LTDMC.dmc_set_io_map_virtual(this._CardId, Bitno, MapIoType, MapIoIndex, Filter);
            OutputMethodCall("dmc_set_io_map_virtual", result, new object[] { this._CardId, Bitno, MapIoType, MapIoIndex, Filter });
            return IsOk(result);
        }
        public bool GetIoMapVirtual(ushort Bitno, ref ushort MapIoType, ref ushort MapIoIndex, ref Double Filter)
        {
            short result = LTDMC.dmc_get_io_map_virtual(this._CardId, Bitno, ref MapIoType, ref MapIoIndex, ref Filter);
            OutputMethodCall("dmc_get_io_map_virtual", result, new object[] { this._CardId, Bitno, MapIoType, MapIoIndex, Filter });
            return IsOk(result);
        }
        /// <summary>
        /// The library result is the input level itself, not a status. Any nonzero value becomes
        /// true, and the method returns true whatever happened. OutputMethodCallNoReuslt is the
        /// reporting path used for such value-returning calls.
        /// </summary>
        public bool ReadInbitVirtual(ushort Bitno, ref bool status)
        {
            short result = LTDMC.dmc_read_inbit_virtual(this._CardId, Bitno);
            OutputMethodCallNoReuslt("dmc_read_inbit_virtual", result, new object[] { this._CardId, Bitno });
            status = result == 0 ? false : true;
            return true;
        }
        /// <summary>
        /// DownloadConfigfile and DownloadFirmware pass the path string straight to the library,
        /// which does the reading. A rejected file shows up only as a failure code.
        /// </summary>
        public bool DownloadConfigfile(String FileName)
        {
            short result = LTDMC.dmc_download_configfile(this._CardId, FileName);
            OutputMethodCall("dmc_download_configfile", result, new object[] { this._CardId, FileName });
            return IsOk(result);
        }
        public bool DownloadFirmware(String FileName)
        {
            short result = LTDMC.dmc_download_firmware(this._CardId, FileName);
            OutputMethodCall("dmc_download_firmware", result, new object[] { this._CardId, FileName });
            return IsOk(result);
        }
        #endregion

        #region 运动设置
        /// <summary>
        /// The three bools go in as 1 or 0 ushorts. Example: enable true, source_enc false,
        /// stop_dec true gives 1, 0, 1. N_limit and P_limit pass through as raw int positions.
        /// </summary>
        public bool SetSoftlimit(ushort Axis, bool enable, bool source_enc, bool stop_dec, int N_limit, int P_limit)
        {
            ushort enableP = (ushort)(enable ? 1 : 0);
            ushort source_encP = (ushort)(source_enc ? 1 : 0);
            ushort stop_decP = (ushort)(stop_dec ? 1 : 0);
            short result = LTDMC.dmc_set_softlimit(this._CardId, Axis, enableP, source_encP, stop_decP, N_limit, P_limit);
            OutputMethodCall("dmc_set_softlimit", result, new object[] { this._CardId, Axis, enableP, source_encP, stop_decP, N_limit, P_limit });
            return IsOk(result);
        }
        public bool GetSoftlimit(ushort Axis, ref bool enable, ref bool source_enc, ref bool stop_dec, ref int N_limit, ref int P_limit)
        {
            ushort enableP = 0;
            ushort source_encP = 0;
            ushort stop_decP = 0;
            // The three flags come back as ushort locals that start at 0. If the library writes
            // nothing, the flags below read as false.
            short result = LTDMC.dmc_get_softlimit(this._CardId, Axis, ref enableP, ref source_encP, ref stop_decP, ref N_limit, ref P_limit);
            OutputMethodCall("dmc_get_softlimit", result, new object[] { this._CardId, Axis, enableP, source_encP, stop_decP, N_limit, P_limit });
            // The conversions run even when the call fails, so the refs are overwritten either
            // way. Their value then depends on whatever the library left in the locals.
            enable = enableP == 0 ? false : true;
            source_enc = source_encP == 0 ? false : true;
            // stop_dec is true only for exactly 1, while enable and source_enc are true for any
            // nonzero value. A returned 2 gives stop_dec false but enable true.
            stop_dec = stop_decP == 1 ? true : false;
            return IsOk(result);
        }
        /// <summary>
        /// EL settings pass through as raw ushort codes, unlike the EMG and DSTP wrappers, which
        /// take bools.
        /// </summary>
        public bool SetELMode(ushort Axis, ushort EL_enable, ushort EL_logic, ushort EL_mode)
        {
            short result = LTDMC.dmc_set_el_mode(this._CardId, Axis, EL_enable, EL_logic, EL_mode);
            OutputMethodCall("dmc_set_el_mode", result, new object[] { this._CardId, Axis, EL_enable, EL_logic, EL_mode });
            return IsOk(result);
        }
        public bool GetELMode(ushort Axis, ref ushort EL_enable, ref ushort EL_logic, ref ushort EL_mode)
        {
            short result = LTDMC.dmc_get_el_mode(this._CardId, Axis, ref EL_enable, ref EL_logic, ref EL_mode);
            OutputMethodCall("dmc_get_el_mode", result, new object[] { this._CardId, Axis, EL_enable, EL_logic, EL_mode });
            return IsOk(result);
        }
        /// <summary>
        /// enable and emg_logic become 1 or 0 before the call. The report shows these converted
        /// codes, not the bools.
        /// </summary>
        public bool SetEMGMode(ushort Axis, bool enable, bool emg_logic)
        {
            ushort enablep = (ushort)(enable ? 1 : 0);
            ushort emg_logicp = (ushort)(emg_logic ? 1 : 0);
            short result = LTDMC.dmc_set_emg_mode(this._CardId, Axis, enablep, emg_logicp);
            OutputMethodCall("dmc_set_emg_mode", result, new object[] { this._CardId, Axis, enablep, emg_logicp });
            return IsOk(result);
        }
        /// <summary>
        /// Nonzero returned codes read as true. Like the other bool getters, the conversion runs
        /// whether or not the call succeeded.
        /// </summary>
        public bool GetEMGMode(ushort Axis, ref bool enable, ref bool emg_logic)
        {
            ushort enablep = 0;
            ushort emg_logicp = 0;
            short result = LTDMC.dmc_get_emg_mode(this._CardId, Axis, ref enablep, ref emg_logicp);
            OutputMethodCall("dmc_get_emg_mode", result, new object[] { this._CardId, Axis, enablep, emg_logicp });
            enable = enablep == 0 ? false : true;
            emg_logic = emg_logicp == 0 ? false : true;
            return IsOk(result);
        }
        /// <summary>
        /// Same bool-to-1/0 scheme as SetEMGMode, for the per-axis DSTP input mode.
        /// </summary>
        public bool SetIODstpMode(ushort Axis, bool enable, bool logic)
        {
            ushort enablep = (ushort)(enable ? 1 : 0);
            ushort logicp = (ushort)(logic ? 1 : 0);
            short result = LTDMC.dmc_set_io_dstp_mode(this._CardId, Axis, enablep, logicp);
            OutputMethodCall("dmc_set_io_dstp_mode", result, new object[] { this._CardId, Axis, enablep, logicp });
            return IsOk(result);
        }
        public bool GetIODstpMode(ushort Axis, ref bool enable, ref bool logic)
        {
            ushort enablep = 0;
            ushort logicp = 0;
            short result = LTDMC.dmc_get_io_dstp_mode(this._CardId, Axis, ref enablep, ref logicp);
            OutputMethodCall("dmc_get_io_dstp_mode", result, new object[] { this._CardId, Axis, enablep, logicp });
            enable = enablep == 0 ? false : true;
            logic = logicp == 0 ? false : true;
            return IsOk(result);
        }
        /// <summary>
        /// Stop_time is a double handed through unchanged. Its unit is whatever the library
        /// defines.
        /// </summary>
        public bool SetDecStopTime(ushort Axis, double Stop_time)
        {
            short result = LTDMC.dmc_set_dec_stop_time(this._CardId, Axis, Stop_time);
            OutputMethodCall("dmc_set_dec_stop_time", result, new object[] { this._CardId, Axis, Stop_time });
            return IsOk(result);
        }
        public bool GetDecStopTime(ushort Axis, ref double Stop_time)
        {
            short result = LTDMC.dmc_get_dec_stop_time(this._CardId, Axis, ref Stop_time);
            OutputMethodCall("dmc_get_dec_stop_time", result, new object[] { this._CardId, Axis, Stop_time });
            return IsOk(result);
        }
        /// <summary>
        /// All five motion values are doubles in the order minimum velocity, maximum velocity,
        /// acceleration time, deceleration time, stop velocity. Swapping two still compiles, so the
        /// order is the only guard.
        /// </summary>
        public bool SetProfile(ushort Axis, double Min_Vel, double Max_Vel, double Tacc, double Tdec, double Stop_vel)
        {
            short result = LTDMC.dmc_set_profile(this._CardId, Axis, Min_Vel, Max_Vel, Tacc, Tdec, Stop_vel);
            OutputMethodCall("dmc_set_profile", result, new object[] { this._CardId, Axis, Min_Vel, Max_Vel, Tacc, Tdec, Stop_vel });
            return IsOk(result);
        }

        public bool GetProfile(ushort Axis, ref double Min_Vel, ref double Max_Vel, ref double Tacc, ref double Tdec, ref double Stop_vel)
        {
            short result = LTDMC.dmc_get_profile(this._CardId, Axis, ref Min_Vel, ref Max_Vel, ref Tacc, ref Tdec, ref Stop_vel);
            OutputMethodCall("dmc_get_profile", result, new object[] { this._CardId, Axis, Min_Vel, Max_Vel, Tacc, Tdec, Stop_vel });
            return IsOk(result);
        }

        /// <summary>
        /// The S-profile mode is fixed at 0, as the inline comment notes. Only para varies, and the
        /// mode is included in the report.
        /// </summary>
        public bool SetSProfile(ushort Axis, double para)
        {
            ushort SprofileMode = 0;//常用为0
            short result = LTDMC.dmc_set_s_profile(this._CardId, Axis, SprofileMode, para);
            OutputMethodCall("dmc_set_s_profile", result, new object[] { this._CardId, Axis, SprofileMode, para });
            return IsOk(result);
        }

        /// <summary>
        /// Reads back the mode 0 slot only, matching what SetSProfile writes.
        /// </summary>
        public bool GetSProfile(ushort Axis, ref double para)
        {
            ushort SprofileMode = 0;//常用为0
            short result = LTDMC.dmc_get_s_profile(this._CardId, Axis, SprofileMode, ref para);
            OutputMethodCall("dmc_get_s_profile", result, new object[] { this._CardId, Axis, SprofileMode, para });
            return IsOk(result);
        }
        /// <summary>
        /// Profile for a coordinate system Crd rather than a single axis. It takes the same five
        /// doubles in the same order as SetProfile.
        /// </summary>
        public bool SetVectorProfileMulticoor(ushort Crd, double Min_Vel, double Max_Vel, double Tacc, double Tdec, double Stop_Vel)
        {
            short result = LTDMC.dmc_set_vector_profile_multicoor(this._CardId, Crd, Min_Vel, Max_Vel, Tacc, Tdec, Stop_Vel);
            OutputMethodCall("dmc_set_vector_profile_multicoor", result, new object[] { this._CardId, Crd, Min_Vel, Max_Vel, Tacc, Tdec, Stop_Vel });
            return IsOk(result);
        }

        public bool GetVectorProfileMulticoor(ushort Crd, ref double Min_Vel, ref double Max_Vel, ref double Tacc, ref double Tdec, ref double Stop_Vel)
        {
            short result = LTDMC.dmc_get_vector_profile_multicoor(this._CardId, Crd, ref Min_Vel, ref Max_Vel, ref Tacc, ref Tdec, ref Stop_Vel);
            OutputMethodCall("dmc_get_vector_profile_multicoor", result, new object[] { this._CardId, Crd, Min_Vel, Max_Vel, Tacc, Tdec, Stop_Vel });
            return IsOk(result);
        }
        /// <summary>
        /// Outmode passes through raw. The inline comment lists what 0 and 1 select.
        /// </summary>
        public bool SetPulseOutMode(ushort Axis, ushort Outmode) //Outmode 0 代表脉冲方向型  1代表双脉冲型
        {
            short result = LTDMC.dmc_set_pulse_outmode(this._CardId, Axis, Outmode);
            OutputMethodCall("dmc_set_pulse_outmode", result, new object[] { this._CardId, Axis, Outmode });
            return IsOk(result);
        }

        public bool GetPulseOutMode(ushort Axis, ref ushort Outmode)
        {
            short result = LTDMC.dmc_get_pulse_outmode(this._CardId, Axis, ref Outmode);
            OutputMethodCall("dmc_get_pulse_outmode", result, new object[] { this._CardId, Axis, Outmode });
            return IsOk(result);
        }
        /// <summary>
        /// Sets up gear following for axis with the given master and ratio. enable is a raw ushort,
        /// not converted from a bool.
        /// </summary>
        public bool SetGearFollowProfile(ushort axis, ushort enable, ushort master, double ratio)
        {
            short result = LTDMC.dmc_set_gear_follow_profile(this._CardId, axis, enable, master, ratio);
            OutputMethodCall("dmc_set_gear_follow_profile", result, new object[] { this._CardId, axis, enable, master, ratio });
            return IsOk(result);
        }
        public bool GetGearFollowProfile(ushort axis, ref ushort enable, ref ushort master, ref double ratio)
        {
            short result = LTDMC.dmc_get_gear_follow_profile(this._CardId, axis,ref enable,ref master, ref ratio);
            OutputMethodCall("dmc_get_gear_follow_profile", result, new object[] { this._CardId, axis, enable, master, ratio });
            return IsOk(result);
        }
        /// <summary>
        /// dstp_error and emg_error are uint thresholds passed unchanged with a raw enable code.
        /// </summary>
        public bool SetGrantErrorProtect(ushort axis, ushort enable, uint dstp_error, uint emg_error)
        {
            short result = LTDMC.dmc_set_grant_error_protect(this._CardId, axis, enable, dstp_error, emg_error);
            OutputMethodCall("dmc_set_grant_error_protect", result, new object[] { this._CardId, axis, enable, dstp_error, emg_error });
            return IsOk(result);
        }
        public bool GetGrantErrorProtect(ushort axis, ref ushort enable, ref uint dstp_error, ref uint emg_error)
        {
            short result = LTDMC.dmc_get_grant_error_protect(this._CardId, axis, ref enable, ref dstp_error, ref emg_error);
            OutputMethodCall("dmc_get_grant_error_protect", result, new object[] { this._CardId, axis, enable, dstp_error, emg_error });
            return IsOk(result);
        }
        #endregion

        #region 运动控制
        /// <summary>
        /// Dist is an integer count, unlike PmoveUnit's double. Posi_mode goes through untouched,
        /// so it must be a code the library accepts.
        /// </summary>
        public bool Pmove(ushort Axis, Int32 Dist, ushort Posi_mode)
        {
            short result = LTDMC.dmc_pmove(this._CardId, Axis, Dist, Posi_mode);
            OutputMethodCall("dmc_pmove", result, new object[] { this._CardId, Axis, Dist, Posi_mode });
            return IsOk(result);
        }
        /// <summary>
        /// Shares its signature with UpdateTargetPosition below. Only the library entry differs, so
        /// the right one must be picked by name.
        /// </summary>
        public bool ResetTargetPosition(ushort Axis, Int32 Dist, ushort Posi_mode)
        {
            short result = LTDMC.dmc_reset_target_position(this._CardId, Axis, Dist, Posi_mode);
            OutputMethodCall("dmc_reset_target_position", result, new object[] { this._CardId, Axis, Dist, Posi_mode });
            return IsOk(result);
        }
        /// <summary>
        /// Uses the same card field as the others, accessed without "this".
        /// </summary>
        public bool ChangeSpeed(ushort Axis, double Curr_Vel, double Taccdec)
        {
            short result = LTDMC.dmc_change_speed(_CardId, Axis, Curr_Vel, Taccdec);
            OutputMethodCall("dmc_change_speed", result, new object[] { this._CardId, Axis, Curr_Vel, Taccdec });
            return IsOk(result);
        }
        public bool UpdateTargetPosition(ushort Axis, Int32 Dist, ushort Posi_mode)
        {
            short result = LTDMC.dmc_update_target_position(this._CardId, Axis, Dist, Posi_mode);
            OutputMethodCall("dmc_update_target_position", result, new object[] { this._CardId, Axis, Dist, Posi_mode });
            return IsOk(result);
        }
        /// <summary>
        /// Count is passed separately from the three arrays and is not derived from their lengths.
        /// The caller keeps Count within the arrays it supplies.
        /// </summary>
        public bool PvtTable(ushort Axis, uint Count, double[] pTime, int[] pPos, double[] pVel)
        {
            short result = LTDMC.dmc_PvtTable(this._CardId, Axis, Count, pTime, pPos, pVel);
            OutputMethodCall("dmc_PvtTable", result, new object[] { this._CardId, Axis, Count, pTime, pPos, pVel });
            return IsOk(result);
        }
        /// <summary>
        /// PTS table: same shape as PvtTable, but the third array holds percentages instead of
        /// velocities.
        /// </summary>
        public bool PtsTable(ushort Axis, uint Count, double[] pTime, int[] pPos, double[] pPercent)
        {
            short result = LTDMC.dmc_PtsTable(this._CardId, Axis, Count, pTime, pPos, pPercent);
            OutputMethodCall("dmc_PtsTable", result, new object[] { this._CardId, Axis, Count, pTime, pPos, pPercent });
            return IsOk(result);
        }
        /// <summary>
        /// Takes one start velocity and one end velocity instead of a per-point velocity array.
        /// </summary>
        public bool PvtsTable(ushort Axis, uint Count, double[] pTime, int[] pPos, double velBegin, double velEnd)
        {
            short result = LTDMC.dmc_PvtsTable(this._CardId, Axis, Count, pTime, pPos, velBegin, velEnd);
            OutputMethodCall("dmc_PvtsTable", result, new object[] { this._CardId, Axis, Count, pTime, pPos, velBegin, velEnd });

            return IsOk(result);
        }
        /// <summary>
        /// Time and position arrays only. Count governs how many entries the library reads.
        /// </summary>
        public bool PttTable(ushort Axis, uint Count, double[] pTime, int[] pPos)
        {
            short result = LTDMC.dmc_PttTable(this._CardId, Axis, Count, pTime, pPos);
            OutputMethodCall("dmc_PttTable", result, new object[] { this._CardId, Axis, Count, pTime, pPos });

            return IsOk(result);
        }
        /// <summary>
        /// AxisNum is passed with AxisList and not checked against its length.
        /// </summary>
        public bool PvtMove(ushort AxisNum, ushort[] AxisList)
        {
            short result = LTDMC.dmc_PvtMove(this._CardId, AxisNum, AxisList);
            OutputMethodCall("dmc_PvtMove", result, new object[] { this._CardId, AxisNum, AxisList });
            return IsOk(result);
        }
        /// <summary>
        /// Dir is a raw direction code. The move continues until a stop call such as Stop or
        /// EmgStop, as far as this wrapper is concerned.
        /// </summary>
        public bool Vmove(ushort Axis, ushort Dir)
        {
            short result = LTDMC.dmc_vmove(this._CardId, Axis, Dir);
            OutputMethodCall("dmc_vmove", result, new object[] { this._CardId, Axis, Dir });
            return IsOk(result);
        }
        /// <summary>
        /// Linear move in coordinate system Crd with integer distances. LineUnit is the
        /// double-valued form.
        /// </summary>
        public bool LineMulticoor(ushort Crd, ushort AxisNum, ushort[] AxisList, int[] DistList, ushort Posi_mode)
        {
            short result = LTDMC.dmc_line_multicoor(this._CardId, Crd, AxisNum, AxisList, DistList, Posi_mode);
            OutputMethodCall("dmc_line_multicoor", result, new object[] { this._CardId, Crd, AxisNum, AxisList, DistList, Posi_mode });
            return IsOk(result);
        }
        /// <summary>
        /// No axis-count argument is passed. The library takes the axis count from its own fixed
        /// expectation for arcs.
        /// </summary>
        public bool ArcMoveMulticoor(ushort Crd, ushort[] AxisList, int[] Target_Pos, int[] Cen_Pos, ushort Arc_Dir, ushort Posi_mode)
        {
            short result = LTDMC.dmc_arc_move_multicoor(this._CardId, Crd, AxisList, Target_Pos, Cen_Pos, Arc_Dir, Posi_mode);
            OutputMethodCall("dmc_arc_move_multicoor", result, new object[] { this._CardId, Crd, AxisList, Target_Pos, Cen_Pos, Arc_Dir, Posi_mode });
            return IsOk(result);
        }
        #endregion

        #region 回零运动
        /// <summary>
        /// The filter is fixed at 0, so only the origin logic is configurable through this wrapper.
        /// </summary>
        public bool SetHomePinLogic(ushort Axis, bool org_logic)
        {
            ushort orgp = org_logic ? (ushort)1 : (ushort)0;
            Double filter = 0;
            short result = LTDMC.dmc_set_home_pin_logic(this._CardId, Axis, orgp, filter);
            OutputMethodCall("dmc_set_home_pin_logic", result, new object[] { this._CardId, Axis, orgp, filter });
            return IsOk(result);
        }
        /// <summary>
        /// The returned filter is discarded. Only the logic is converted, with nonzero read as
        /// true.
        /// </summary>
        public bool GetHomePinLogic(ushort Axis, ref bool org_logic)
        {
            ushort orgp = 0;
            Double filter = 0;
            short result = LTDMC.dmc_get_home_pin_logic(this._CardId, Axis, ref orgp, ref filter);
            OutputMethodCall("dmc_get_home_pin_logic", result, new object[] { this._CardId, Axis, orgp, filter });
            org_logic = orgp == 0 ? false : true;
            return IsOk(result);
        }
        /// <summary>
        /// Converts home_dir and latch_source_enc to 1 or 0. The library order is direction,
        /// velocity, mode, then latch source, unlike this method's parameter order.
        /// </summary>
        public bool SetHomeMode(ushort Axis, bool home_dir, double Vel, ushort mode, bool latch_source_enc)
        {
            ushort lates_encp = (ushort)(latch_source_enc ? 1 : 0);
            ushort home_dirp = (ushort)(home_dir ? 1 : 0);
            short result = LTDMC.dmc_set_homemode(this._CardId, Axis, home_dirp, Vel, mode, lates_encp);
            OutputMethodCall("dmc_set_homemode", result, new object[] { this._CardId, Axis, home_dirp, Vel, mode, lates_encp });
            return IsOk(result);
        }
       
        /// <summary>
        /// Both flags are converted after the call, whether or not it succeeded. Vel and mode are
        /// written directly through the refs.
        /// </summary>
        public bool GetHomeMode(ushort Axis, ref bool home_dir, ref double Vel, ref ushort mode, ref bool latch_source_enc)
        {
            ushort lates_encp = 0;
            ushort home_dirp = 0;
            short result = LTDMC.dmc_get_homemode(this._CardId, Axis, ref home_dirp, ref Vel, ref mode, ref lates_encp);
            OutputMethodCall("dmc_get_homemode", result, new object[] { this._CardId, Axis, home_dirp, Vel, mode, lates_encp });
             latch_source_enc = lates_encp == 0 ? false: true;
             home_dir = home_dirp == 0 ? false : true;
            return IsOk(result);
        }
        public bool HomeMove(ushort Axis)
        {
            short result = LTDMC.dmc_home_move(this._CardId, Axis);
            OutputMethodCall("dmc_home_move", result, new object[] { this._CardId, Axis });
            return IsOk(result);
        }
        /// <summary>
        /// Four doubles in the order low velocity, high velocity, acceleration time, deceleration
        /// time.
        /// </summary>
        public bool SetHomeProfileUnit(ushort axis, double low_vel, double high_vel, double tacc, double tdec)
        {
            short result = LTDMC.dmc_set_home_profile_unit(this._CardId, axis, low_vel, high_vel, tacc, tdec);
            OutputMethodCall("dmc_set_home_profile_unit", result, new object[] { this._CardId, axis, low_vel, high_vel, tacc, tdec });
            return IsOk(result);
        }
        public bool GetHomeProfileUnit(ushort axis, ref double low_vel, ref double high_vel, ref double tacc, ref double tdec)
        {
            short result = LTDMC.dmc_get_home_profile_unit(this._CardId, axis, ref low_vel, ref high_vel, ref tacc, ref tdec);
            OutputMethodCall("dmc_get_home_profile_unit", result, new object[] { this._CardId, axis, low_vel, high_vel, tacc, tdec });
            return IsOk(result);
        }
        /// <summary>
        /// Polling read that reports only on failure; a successful state read produces no report.
        /// state is written by the library through the ref.
        /// </summary>
        public bool GetHomeResult(ushort axis, ref ushort state)
        {
            short result = LTDMC.dmc_get_home_result(this._CardId, axis, ref state);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_get_home_result", result, new object[] { this._CardId, axis, state });
                return false;
            }
            return true;
        }
        #endregion

        #region 驱动器接口
        /// <summary>
        /// SD logic and mode pass through as raw codes for one axis.
        /// </summary>
        public bool SetSdMode(ushort Axis, ushort SD_logic, ushort SD_mode)
        {
            short result = LTDMC.dmc_set_sd_mode(this._CardId, Axis, SD_logic, SD_mode);
            OutputMethodCall("dmc_set_sd_mode", result, new object[] { this._CardId, Axis, SD_logic, SD_mode });
            return IsOk(result);
        }
        public bool GetSdMode(ushort Axis, ref ushort SD_logic, ref ushort SD_mode)
        {
            short result = LTDMC.dmc_get_sd_mode(this._CardId, Axis, ref SD_logic, ref SD_mode);
            OutputMethodCall("dmc_get_sd_mode", result, new object[] { this._CardId, Axis, SD_logic, SD_mode });
            return IsOk(result);
        }
        #endregion

        #region 原点锁存
        /// <summary>
        /// enable, logic and source are raw codes, not bools.
        /// </summary>
        public bool SetHomelatchMode(ushort axis, ushort enable, ushort logic, ushort source)
        {
            short result = LTDMC.dmc_set_homelatch_mode(this._CardId, axis, enable, logic, source);
            OutputMethodCall("dmc_set_homelatch_mode", result, new object[] { this._CardId, axis, enable, logic, source });
            return IsOk(result);
        }
        public bool GetHomelatchMode(ushort axis, ref ushort enable, ref ushort logic, ref ushort source)
        {
            short result = LTDMC.dmc_get_homelatch_mode(this._CardId, axis, ref enable, ref logic, ref source);
            OutputMethodCall("dmc_get_homelatch_mode", result, new object[] { this._CardId, axis, enable, logic, source });
            return IsOk(result);
        }
        /// <summary>
        /// The library result is the flag value itself. It is copied out, the method returns true,
        /// and nothing is reported.
        /// </summary>
        public bool GetHomelatchFlag(ushort axis,  ref short value)
        {
            short result = LTDMC.dmc_get_homelatch_flag(this._CardId, axis);
            value = result;
            return true;
        }
        /// <summary>
        /// Resets the home-latch flag. Unlike the flag read, it reports and uses IsOk.
        /// </summary>
        public bool ResetHomelatchFlag(ushort axis)
        {
            short result = LTDMC.dmc_reset_homelatch_flag(this._CardId, axis);
            OutputMethodCall("dmc_reset_homelatch_flag", result, new object[] { this._CardId, axis});
            return IsOk(result); 
        }
        /// <summary>
        /// The latched value comes back as the library's return value. There is no status to test,
        /// so the result is always true.
        /// </summary>
        public bool GetHomelatchValue(ushort axis, ref int value)
        {
            Int32 result = LTDMC.dmc_get_homelatch_value(this._CardId, axis);
            value = result;
            return true;
        }
        #endregion

        #region 手轮
        /// <summary>
        /// Selects the handwheel input channel card-wide by index. No axis is involved.
        /// </summary>
        public bool SetHandwheelChannel(ushort index)
        {
            short result = LTDMC.dmc_set_handwheel_channel(this._CardId, index);
            OutputMethodCall("dmc_set_handwheel_channel", result, new object[] { this._CardId, index});
            return IsOk(result);
        }
        public bool GetHandwheelChannel(ref ushort index)
        {
            short result = LTDMC.dmc_get_handwheel_channel(this._CardId, ref index);
            OutputMethodCall("dmc_get_handwheel_channel", result, new object[] { this._CardId, index });
            return IsOk(result);
        }
        /// <summary>
        /// multi is an int and vh a double. Both pass through unchanged with the raw inmode code.
        /// </summary>
        public bool SetHandwheelInmode(ushort axis, ushort inmode, int multi,double vh)
        {
            short result = LTDMC.dmc_set_handwheel_inmode(this._CardId, axis, inmode, multi, vh);
            OutputMethodCall("dmc_set_handwheel_inmode", result, new object[] { this._CardId, axis, inmode, multi, vh });
            return IsOk(result);
        }
        public bool GetHandwheelInmode(ushort axis, ref ushort inmode, ref int multi, ref double vh )
        {
            short result = LTDMC.dmc_get_handwheel_inmode(this._CardId, axis, ref inmode, ref multi, ref vh);
            OutputMethodCall("dmc_get_handwheel_inmode", result, new object[] { this._CardId, axis, inmode, multi, vh });
            return IsOk(result);
        }

        /// <summary>
        /// AxisNum and the two arrays describe several axes driven by one handwheel. The arrays go
        /// to the library as-is.
        /// </summary>
        public bool SetHandwheelInmodeExtern(ushort inmode, ushort AxisNum, ushort[] AxisList, int[] multi)
        {
            short result = LTDMC.dmc_set_handwheel_inmode_extern(this._CardId, inmode, AxisNum, AxisList, multi);
            OutputMethodCall("dmc_set_handwheel_inmode_extern", result, new object[] { this._CardId, inmode, AxisNum, AxisList, multi });
            return IsOk(result);
        }
        /// <summary>
        /// AxisNum and inmode come back by ref. AxisList and multi are caller-allocated arrays
        /// passed straight to the library, so they must be large enough.
        /// </summary>
        public bool GetHandwheelInmodeExtern(ref ushort inmode, ref ushort AxisNum, ushort[] AxisList, int[] multi)
        {
            short result = LTDMC.dmc_get_handwheel_inmode_extern(this._CardId, ref inmode, ref AxisNum, AxisList, multi);
            OutputMethodCall("dmc_get_handwheel_inmode_extern", result, new object[] { this._CardId, inmode, AxisNum, AxisList, multi });
            return IsOk(result);
        }
        /// <summary>
        /// Starts handwheel motion for the axis using the settings made above.
        /// </summary>
        public bool HandwheelMove(ushort axis)
        {
            short result = LTDMC.dmc_handwheel_move(this._CardId, axis);
            OutputMethodCall("dmc_handwheel_move", result, new object[] { this._CardId, axis });
            return IsOk(result);
        }
        public bool SetHandwheelEncoder(ushort ch, Int32 pos)
        {
            short result = LTDMC.dmc_set_handwheel_encoder(this._CardId, ch, pos);
            OutputMethodCall("dmc_set_handwheel_encoder", result, new object[] { this._CardId, ch, pos });
            return IsOk(result);
        }
        /// <summary>
        /// Reports only on failure, like the other position polls, so frequent reads stay quiet on
        /// success.
        /// </summary>
        public bool GetHandwheelEncoder(ushort ch, ref int pos)
        {
            short result = LTDMC.dmc_get_handwheel_encoder(this._CardId, ch, ref pos);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_get_handwheel_encoder", result, new object[] { this._CardId, ch, pos });
                return false;
            }
            return true;
        }
        #endregion

        #region 计数器闭环
        /// <summary>
        /// mode is a raw counter input code per axis.
        /// </summary>
        public bool SetCounterInmode(ushort axis, ushort mode)
        {
            short result = LTDMC.dmc_set_counter_inmode(this._CardId, axis, mode);
            OutputMethodCall("dmc_set_counter_inmode", result, new object[] { this._CardId, axis, mode });
            return IsOk(result);
        }
        public bool GetCounterInmode(ushort axis, ref ushort mode)
        {
            short result = LTDMC.dmc_get_counter_inmode(this._CardId, axis,ref mode);
            OutputMethodCall("dmc_get_counter_inmode", result, new object[] { this._CardId, axis, mode });
            return IsOk(result);
        }
        /// <summary>
        /// Overwrites the encoder count of the axis with encoder_value.
        /// </summary>
        public bool SetEncoder(ushort axis, Int32 encoder_value)
        {
            short result = LTDMC.dmc_set_encoder(this._CardId, axis, encoder_value);
            OutputMethodCall("dmc_set_encoder", result, new object[] { this._CardId, axis, encoder_value });
            return IsOk(result);
        }
        /// <summary>
        /// The encoder count is the library's return value, so the method cannot report failure and
        /// returns true.
        /// </summary>
        public bool GetEncoder(ushort axis, ref int value)
        {
            Int32 result = LTDMC.dmc_get_encoder(this._CardId, axis);
            value = result;
            return true;
        }
        /// <summary>
        /// The bool becomes the first mode argument as 1 or 0. The second mode argument and the
        /// filter are fixed at 0 and cannot be set from here.
        /// </summary>
        public bool SetEzMode(ushort axis,  bool ez_logic)
        {
            ushort enableP = (ushort)(ez_logic ? 1 : 0);
            ushort ez_closeP = 0;
            double filter = 0;
            short result = LTDMC.dmc_set_ez_mode(_CardId, axis, enableP, ez_closeP, filter);
            OutputMethodCall("dmc_set_ez_mode", result, new object[] { this._CardId, axis, enableP, ez_closeP, filter });
            return IsOk(result);
        }
        /// <summary>
        /// Only the first returned code becomes ez_logic. ez_closeP and filter are read but then
        /// dropped after being reported.
        /// </summary>
        public bool GetEzMode(ushort axis,  ref bool ez_logic)
        {
            ushort enableP = 0;
            ushort ez_closeP = 0;
            double filter = 0;
            short result = LTDMC.dmc_get_ez_mode(this._CardId, axis, ref enableP, ref ez_closeP, ref filter);
            OutputMethodCall("dmc_get_ez_mode", result, new object[] { this._CardId, axis, enableP, ez_closeP, filter });
            ez_logic = enableP == 0 ? false : true;
            return IsOk(result);
        }
        /// <summary>
        /// The int arguments are cast to ushort. In an unchecked context 65537 becomes 1 and -1
        /// becomes 65535 before reaching the library.
        /// </summary>
        public bool SetExtraEncoderMode(int ch, int mode, int multi)
        {
            short result = LTDMC.dmc_set_extra_encoder_mode(this._CardId, (ushort)ch, (ushort)mode, (ushort)multi);
            OutputMethodCall("dmc_set_extra_encoder_mode", result, new object[] { this._CardId, (ushort)ch, (ushort)mode, (ushort)multi});
            return IsOk(result);
        }
        /// <summary>
        /// Returns mode and multi widened from ushort without any report. The refs are assigned
        /// even on failure.
        /// </summary>
        public bool GetExtraEncoderMode(int ch, ref int mode, ref int multi)
        {
            ushort modeget = 0;
            ushort multiget = 0;
            short result = LTDMC.dmc_get_extra_encoder_mode(this._CardId, (ushort)ch, ref modeget, ref multiget);
            mode = modeget;
            multi = multiget;
            return IsOk(result);
        }
        /// <summary>
        /// The channel is narrowed to ushort; pos passes as a full int.
        /// </summary>
        public bool SetExtraEncoder(int ch, int pos)
        {
            short result = LTDMC.dmc_set_extra_encoder(this._CardId, (ushort)ch, pos);
            OutputMethodCall("dmc_set_extra_encoder", result, new object[] { this._CardId, (ushort)ch, pos });
            return IsOk(result);
        }
        /// <summary>
        /// No report on either path; success is just IsOk of the code.
        /// </summary>
        public bool GetExtraEncoder(int ch, ref int pos)
        {
            short result = LTDMC.dmc_get_extra_encoder(this._CardId, (ushort)ch,ref pos);
            return IsOk(result);
        }
        #endregion

        #region 锁存器
        /// <summary>
        /// ltc_logic and ltc_mode are raw codes with a double filter, for one axis.
        /// </summary>
        public bool SetLtcMode(ushort axis, ushort ltc_logic, ushort ltc_mode, double filter)
        {
            short result = LTDMC.dmc_set_ltc_mode(this._CardId, axis, ltc_logic, ltc_mode, filter);
            OutputMethodCall("dmc_set_ltc_mode", result, new object[] { this._CardId, axis, ltc_logic, ltc_mode, filter});
            return IsOk(result);
        }
        public bool GetLtcMode(ushort axis, ref ushort ltc_logic, ref ushort ltc_mode, ref double filter)
        {
            short result = LTDMC.dmc_get_ltc_mode(this._CardId, axis, ref ltc_logic, ref ltc_mode, ref filter);
            OutputMethodCall("dmc_get_ltc_mode", result, new object[] { this._CardId, axis, ltc_logic, ltc_mode, filter });
            return IsOk(result);
        }
        /// <summary>
        /// 设置锁存捕获模式
        /// </summary>
        /// <param name="axis"></param>
        /// <param name="all_enable">0：独立触发模式 1：全局触发模式</param>
        /// <param name="latch_source">0：编码器位置 1：指令位置</param>
        /// <param name="triger_chunnel">输入bit编号：bit0=关闭  bit1=IO1  bit2=IO2  bit3=IO3  bit4=IO4
        ///                            bit5=轴报警信号, bit6=Z信号输入 bit7=手轮触发信号输入
        ///                            bit8-15：ENC1-ENC8编码器输入</param>
        /// <returns></returns>
        public bool SetLatchMode(ushort axis, ushort all_enable, ushort latch_source, ushort triger_chunnel)
        {
            // triger_chunnel passes through as a bit mask. By the table above, 0x0102 sets bit1
            // and bit8, selecting IO1 and ENC1.
            short result = LTDMC.dmc_set_latch_mode(this._CardId, axis, all_enable, latch_source, triger_chunnel);
            OutputMethodCall("dmc_set_latch_mode", result, new object[] { this._CardId, axis, all_enable, latch_source, triger_chunnel });
            return IsOk(result);
        }
        /// <summary>
        /// 获取锁存捕获模式
        /// </summary>
        /// <param name="axis"></param>
        /// <param name="all_enable">0：独立触发模式 1：全局触发模式</param>
        /// <param name="latch_source">0：编码器位置 1：指令位置</param>
        /// <param name="triger_chunnel">输入bit编号：bit0=关闭  bit1=IO1  bit2=IO2  bit3=IO3  bit4=IO4
        ///                            bit5=轴报警信号, bit6=Z信号输入 bit7=手轮触发信号输入
        ///                            bit8-15：ENC1-ENC8编码器输入</param>
        /// <returns></returns>
        public bool GetLatchMode(ushort axis, ref ushort all_enable, ref ushort latch_source, ref ushort triger_chunnel )
        {
            short result = LTDMC.dmc_get_latch_mode(this._CardId, axis, ref all_enable, ref latch_source, ref triger_chunnel);
            OutputMethodCall("dmc_get_latch_mode", result, new object[] { this._CardId, axis, all_enable, latch_source, triger_chunnel });
            return IsOk(result);
        }
        /// <summary>
        /// The latched value is the return value, so true is returned regardless.
        /// </summary>
        public bool GetLatchValue(ushort axis, ref Int32 value)
        {
            int result = LTDMC.dmc_get_latch_value(this._CardId, axis);
            value = result;
            return true;
        }
        /// <summary>
        /// Flag read with no status. The raw short is copied out unchanged.
        /// </summary>
        public bool GetLatchFlag(ushort axis, ref short value)
        {
            short result = LTDMC.dmc_get_latch_flag(this._CardId, axis);
            value = result;
            return true;
        }
        public bool ResetLatchFlag(ushort axis)
        {
            short result = LTDMC.dmc_reset_latch_flag(this._CardId, axis);
            OutputMethodCall("dmc_reset_latch_flag", result, new object[] { this._CardId, axis  });
            return IsOk(result);
        }
        //额外编码器
        public bool GetLatchValueExtern(ushort axis, ushort Index, ref Int32 value)
        {
            // Index picks which latched entry to read. The value comes back as the return value
            // with no status.
            Int32 result = LTDMC.dmc_get_latch_value_extern(this._CardId, axis, Index);
            value = result;
            return true;
        }
        /// <summary>
        /// Extern flag counterpart of GetLatchFlag. It returns true and reports nothing.
        /// </summary>
        public bool GetLatchFlagExtern(ushort axis,  ref short value)
        {
            short result = LTDMC.dmc_get_latch_flag_extern(this._CardId, axis);
            value = result;
            return true;
        }
        /// <summary>
        /// enable and bitno are raw ushort codes for the per-axis latch output.
        /// </summary>
        public bool SetLtcOutMode(ushort axis, ushort enable, ushort bitno)
        {
            short result = LTDMC.dmc_SetLtcOutMode(_CardId, axis, enable, bitno);
            OutputMethodCall("dmc_SetLtcOutMode", result, new object[] { this._CardId, axis, enable, bitno });
            return IsOk(result);

        }

        public bool GetLtcOutMode(ushort axis, ref ushort enable, ref ushort bitno)
        {
            short result = LTDMC.dmc_GetLtcOutMode(_CardId, axis, ref enable, ref bitno);
            OutputMethodCall("dmc_GetLtcOutMode", result, new object[] { this._CardId, axis, enable, bitno });
            return IsOk(result);

        }

        /// <summary>
        /// time is an int passed unchanged.
        /// </summary>
        public bool SetLatchStopTime(ushort axis, int time)
        {
            short result = LTDMC.dmc_set_latch_stop_time(this._CardId, axis, time);
            OutputMethodCall("dmc_set_latch_stop_time", result, new object[] { this._CardId, axis, time });
            return IsOk(result);
        }
        public bool GetLatchStopTime(ushort axis, ref int time)
        {
            short result = LTDMC.dmc_get_latch_stop_time(this._CardId, axis, ref time);
            OutputMethodCall("dmc_get_latch_stop_time", result, new object[] { this._CardId, axis, time });
            return IsOk(result);
        }
        //软件锁存
        public bool LatchSetMode(int ltc, int mode, int logic, double filter)
        {
            // All int parameters are narrowed to ushort. The same casts appear in the report so it
            // shows what the library received.
            short result = LTDMC.dmc_ltc_set_mode(_CardId, (ushort)ltc, (ushort)mode, (ushort)logic, filter);
            OutputMethodCall("dmc_ltc_set_mode", result, new object[] { _CardId, (ushort)ltc, (ushort)mode, (ushort)logic, filter });
            return IsOk(result);           
        }
        public bool LatchGetMode(int ltc, ref int mode, ref int logic, ref double filter)
        {
            ushort PMode = 0;
            ushort PLogic = 0;
            // The library result is held as Int32 and cast to short only for the report. IsOk
            // receives the full int.
            Int32 result = LTDMC.dmc_ltc_get_mode(_CardId, (ushort)ltc, ref PMode, ref PLogic, ref filter);
            OutputMethodCall("dmc_ltc_get_mode", (short)result, new object[] { _CardId, (ushort)ltc, PMode, PLogic, filter });
            // mode and logic are widened after the call, whether or not it succeeded.
            mode = PMode;
            logic = PLogic;
            return IsOk(result);
        }
        public bool LatchSetSource(int ltc, int axis, int source)
        {
            short result = LTDMC.dmc_ltc_set_source(_CardId, (ushort)ltc, (ushort)axis, (ushort)source);
            OutputMethodCall("dmc_ltc_set_source", result, new object[] { _CardId, (ushort)ltc, (ushort)axis, (ushort)source });
            return IsOk(result);  
        }
        /// <summary>
        /// ltc and axis are inputs. Only the source comes back, widened from ushort.
        /// </summary>
        public bool LatchGetSource(int ltc, int axis, ref int source)
        {
            ushort PSource = 0;
            var result = LTDMC.dmc_ltc_get_source(_CardId, (ushort)ltc, (ushort)axis, ref PSource);
            OutputMethodCall("dmc_ltc_get_source", result, new object[] { _CardId, (ushort)ltc, (ushort)axis, PSource});
            source = PSource;
            return IsOk(result);
        }
        /// <summary>
        /// Resets latch number ltc, narrowed to ushort.
        /// </summary>
        public bool LatchReset(int ltc)
        {
            var result=LTDMC.dmc_ltc_reset(_CardId, (ushort)ltc);
            OutputMethodCall("dmc_ltc_reset", result, new object[] { _CardId, (ushort)ltc });
            return IsOk(result);
        }
        /// <summary>
        /// Reports only on failure. num is written by the library through the ref.
        /// </summary>
        public bool LatchGetNumber(int ltc, int axis, ref int num)
        {
            var result=LTDMC.dmc_ltc_get_number(_CardId, (ushort)ltc, (ushort)axis, ref num);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_ltc_get_number", result, new object[] { _CardId, (ushort)ltc, (ushort)axis ,num});
                return false;
            }
            return true;
        }
        /// <summary>
        /// Reads the latched value in units as a double. On success nothing is reported.
        /// </summary>
        public bool LatchGetValue(int ltc, int axis, ref double value)
        {
            var result=LTDMC.dmc_ltc_get_value_unit(_CardId, (ushort)ltc, (ushort)axis, ref value);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_ltc_get_value_unit", result, new object[] { _CardId, (ushort)ltc, (ushort)axis, value});
                return false;
            }
            return true;
        }
        //软件带输入捕获的锁存
        public bool SoftLatchSetMode(int ltc,bool enable, int mode,int ioin, int logic, double filter)
        {
            // enable becomes 1 or 0. The other ints are narrowed to ushort in the order mode,
            // input bit, logic, then the double filter.
            short result = LTDMC.dmc_softltc_set_mode(_CardId, (ushort)ltc,(ushort)(enable?1:0), (ushort)mode, (ushort)ioin, (ushort)logic, filter);
            OutputMethodCall("dmc_softltc_set_mode", result, new object[] { _CardId, (ushort)ltc,(ushort)(enable?1:0), (ushort)mode, (ushort)ioin, (ushort)logic, filter });
            return IsOk(result);
        }
        public bool SoftLatchGetMode(int ltc, ref bool enable, ref int mode,ref int ioin, ref int logic, ref double filter)
        {
            ushort Penable = 0;
            ushort PMode = 0;
            ushort Pioin = 0;
            ushort PLogic = 0;
            // Four ushort locals collect the codes. The Int32 result is cast to short for the
            // report, as in LatchGetMode.
            Int32 result = LTDMC.dmc_softltc_get_mode(_CardId, (ushort)ltc, ref Penable, ref PMode, ref Pioin,ref PLogic, ref filter);
            OutputMethodCall("dmc_softltc_get_mode", (short)result, new object[] { _CardId, (ushort)ltc, Penable, PMode,Pioin, PLogic, filter });
            // enable is true for any nonzero code. mode, ioin and logic are widened from ushort.
            enable = Penable == 0 ?false:true;
            mode = PMode;
            ioin = Pioin;
            logic = PLogic;
            return IsOk(result);
        }
        /// <summary>
        /// Software-latch counterpart of LatchSetSource, with the same narrowing casts.
        /// </summary>
        public bool SoftLatchSetSource(int ltc, int axis, int source)
        {
            short result = LTDMC.dmc_softltc_set_source(_CardId, (ushort)ltc, (ushort)axis, (ushort)source);
            OutputMethodCall("dmc_softltc_set_source", result, new object[] { _CardId, (ushort)ltc, (ushort)axis, (ushort)source });
            return IsOk(result);
        }
        /// <summary>
        /// Returns the source widened from ushort. The ref is assigned even if the call failed.
        /// </summary>
        public bool SoftLatchGetSource(int ltc, int axis, ref int source)
        {
            ushort PSource = 0;
            var result = LTDMC.dmc_softltc_get_source(_CardId, (ushort)ltc, (ushort)axis, ref PSource);
            OutputMethodCall("dmc_softltc_get_source", result, new object[] { _CardId, (ushort)ltc, (ushort)axis, PSource });
            source = PSource;
            return IsOk(result);
        }
        /// <summary>
        /// Resets software latch ltc after narrowing it to ushort.
        /// </summary>
        public bool SoftLatchReset(int ltc)
        {
            var result=LTDMC.dmc_softltc_reset(_CardId, (ushort)ltc);
            OutputMethodCall("dmc_softltc_reset", result, new object[] { _CardId, (ushort)ltc });
            return IsOk(result);
        }
        /// <summary>
        /// Reports only on failure; the count arrives through the ref.
        /// </summary>
        public bool SoftLatchGetNumber(int ltc, int axis, ref int num)
        {
            var result=LTDMC.dmc_softltc_get_number(_CardId, (ushort)ltc, (ushort)axis, ref num);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_softltc_get_number", result, new object[] { _CardId, (ushort)ltc, (ushort)axis, num });
                return false;
            }
            return true;
        }
        /// <summary>
        /// Value in units, with a report only on failure.
        /// </summary>
        public bool SoftLatchGetValue(int ltc, int axis, ref double value)
        {
            var result=LTDMC.dmc_softltc_get_value_unit(_CardId, (ushort)ltc, (ushort)axis, ref value);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_softltc_get_value_unit", result, new object[] { _CardId, (ushort)ltc, (ushort)axis, value });
                return false;
            }
            return true;
        }
        #endregion

        #region 普通比较
        /// <summary>
        /// Per-axis compare setup: enable and cmp_source are raw codes.
        /// </summary>
        public bool CompareSetConfig(ushort axis, ushort enable, ushort cmp_source)
        {
            short result = LTDMC.dmc_compare_set_config(this._CardId, axis, enable, cmp_source);
            OutputMethodCall("dmc_compare_set_config", result, new object[] { this._CardId, axis, enable, cmp_source });
            return IsOk(result);
        }
        public bool CompareGetConfig(ushort axis, ref ushort enable, ref ushort cmp_source)
        {
            short result = LTDMC.dmc_compare_get_config(this._CardId, axis, ref enable, ref cmp_source);
            OutputMethodCall("dmc_compare_get_config", result, new object[] { this._CardId, axis, enable, cmp_source });
            return IsOk(result);
        }
        /// <summary>
        /// Clears the axis compare points, typically before adding a new set with CompareAddPoint.
        /// </summary>
        public bool CompareClearPoints(ushort axis)
        {
            short result = LTDMC.dmc_compare_clear_points(_CardId, axis);
            OutputMethodCall("dmc_compare_clear_points", result, new object[] { this._CardId, axis });
            return IsOk(result);
        }
        /// <summary>
        /// Five-argument overload: action plus a uint action parameter. The six-argument overload
        /// below calls the cycle variant instead, and the argument count decides which one runs.
        /// </summary>
        public bool CompareAddPoint(ushort axis, Int32 pos, ushort dir, ushort action, uint actpara)
        {
            short result = LTDMC.dmc_compare_add_point(_CardId, axis, pos, dir, action, actpara);
            OutputMethodCall("dmc_compare_add_point", result, new object[] { this._CardId, axis, pos, dir, action, actpara });
            return IsOk(result);
        }
        /// <summary>
        /// Position of the current compare point, reported only on failure.
        /// </summary>
        public bool CompareGetCurrentPoint(ushort axis, ref int pos)
        {
            short result = LTDMC.dmc_compare_get_current_point(_CardId, axis, ref pos);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_compare_get_current_point", result, new object[]{this._CardId, axis, pos});
                return false;
            }
            
            return true;
        }
        /// <summary>
        /// Runned and remained counts come through refs. Both report only on failure.
        /// </summary>
        public bool CompareGetPointsRunned(ushort axis, ref int pointNum)
        {
            short result = LTDMC.dmc_compare_get_points_runned(_CardId, axis, ref pointNum);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_compare_get_points_runned", result, new object[] { this._CardId, axis, pointNum });
                return false;
            }
            return true;
        }
        public bool CompareGetPointsRemained(ushort axis, ref int pointNum)
        {
            short result = LTDMC.dmc_compare_get_points_remained(_CardId, axis, ref pointNum);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_compare_get_points_remained", result, new object[] { this._CardId, axis, pointNum });
                return false;
            }
            return true;
        }
        /// <summary>
        /// Same name as the action overload. This one passes an output bit, a cycle and a level to
        /// dmc_compare_add_point_cycle.
        /// </summary>
        public bool CompareAddPoint(ushort axis, Int32 pos, ushort dir, uint bit, uint cycle, ushort level)
        {
            short result = LTDMC.dmc_compare_add_point_cycle(_CardId, axis, pos, dir, bit, cycle, level);
            OutputMethodCall("dmc_compare_add_point_cycle", result, new object[] { this._CardId, axis, pos, dir, bit, cycle, level });
            return IsOk(result);
        }


        /// <summary>
        /// Card-wide compare settings: no axis argument is passed, unlike CompareSetConfig.
        /// </summary>
        public bool CompareSetConfigExtern(ushort enable, ushort cmp_source)
        {
            short result = LTDMC.dmc_compare_set_config_extern(_CardId, enable, cmp_source);
            OutputMethodCall("dmc_compare_set_config_extern", result, new object[] { this._CardId,  enable, cmp_source });
            return IsOk(result);
        }
        public bool CompareGetConfigExtern(ref ushort enable, ref ushort cmp_source)
        {
            short result = LTDMC.dmc_compare_get_config_extern(this._CardId, ref enable, ref cmp_source);
            OutputMethodCall("dmc_compare_get_config_extern", result, new object[] { this._CardId,  enable, cmp_source });
            return IsOk(result);
        }
        public bool CompareClearPointsExtern()
        {
            short result = LTDMC.dmc_compare_clear_points_extern(this._CardId);
            OutputMethodCall("dmc_compare_clear_points_extern", result, new object[] { this._CardId});
            return IsOk(result);
        }
        /// <summary>
        /// Each point spans several axes, with parallel arrays of axis, position and direction.
        /// Their lengths are not checked here.
        /// </summary>
        public bool CompareAddPointExtern(ushort[] axis, int[] pos, ushort[] dir, ushort action, uint actpara)
        {
            short result = LTDMC.dmc_compare_add_point_extern(this._CardId, axis, pos, dir, action, actpara);
            OutputMethodCall("dmc_compare_add_point_extern", result, new object[] { this._CardId, axis, pos, dir, action, actpara });
            return IsOk(result);
        }
        /// <summary>
        /// pos is a caller-allocated array handed to the library and is not resized here.
        /// </summary>
        public bool CompareGetCurrentPointExtern(int[] pos)
        {
            short result = LTDMC.dmc_compare_get_current_point_extern(this._CardId, pos);

            if (!IsOk(result))
            {
                OutputMethodCall("dmc_compare_get_current_point_extern", result, new object[] { this._CardId, pos});
                return false;
            }
            return true;
        }
        /// <summary>
        /// Extern point counts mirror the per-axis forms and report only on failure.
        /// </summary>
        public bool CompareGetPointsRunnedExtern(ref int pointNum)
        {
            short result = LTDMC.dmc_compare_get_points_runned_extern(_CardId, ref pointNum);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_compare_get_points_runned_extern", result, new object[] { this._CardId, pointNum});
                return false;
            }
            return true;
        }
        public bool CompareGetPointsRemainedExtern(ref int pointNum)
        {
            short result = LTDMC.dmc_compare_get_points_remained_extern(_CardId, ref pointNum);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_compare_get_points_remained_extern", result, new object[] { this._CardId, pointNum });
                return false;
            }
            return true;
        }
        #endregion

        #region 硬件比较  差分信号
        /// <summary>
        /// Per-channel hardware compare enable; hcmp picks the channel.
        /// </summary>
        public bool HcmpSetMode(ushort hcmp, ushort cmp_enable)
        {
            short result = LTDMC.dmc_hcmp_set_mode(this._CardId, hcmp, cmp_enable);
            OutputMethodCall("dmc_hcmp_set_mode", result, new object[] { this._CardId, hcmp, cmp_enable});
            return IsOk(result);
        }
        public bool HcmpGetMode(ushort hcmp, ref ushort cmp_enable)
        {
            short result = LTDMC.dmc_hcmp_get_mode(this._CardId, hcmp, ref cmp_enable);
            OutputMethodCall("dmc_hcmp_get_mode", result, new object[] { this._CardId, hcmp, cmp_enable });
            return IsOk(result);
        }
        /// <summary>
        /// Binds channel hcmp to an axis with a source, a logic and a time, all passed unchanged.
        /// </summary>
        public bool HcmpSetConfig(ushort hcmp, ushort axis, ushort cmp_source, ushort cmp_logic, int time)
        {
            short result = LTDMC.dmc_hcmp_set_config(this._CardId, hcmp, axis, cmp_source, cmp_logic, time);
            OutputMethodCall("dmc_hcmp_set_config", result, new object[] { this._CardId, hcmp, axis, cmp_source, cmp_logic, time });
            return IsOk(result);
        }
        public bool HcmpGetConfig(ushort hcmp, ref ushort axis, ref ushort cmp_source, ref ushort cmp_logic, ref int time)
        {
            short result = LTDMC.dmc_hcmp_get_config(this._CardId, hcmp, ref axis, ref cmp_source, ref cmp_logic, ref time);
            OutputMethodCall("dmc_hcmp_get_config", result, new object[] { this._CardId, hcmp, axis, cmp_source, cmp_logic, time });
            return IsOk(result);
        }
        /// <summary>
        /// Queues one integer compare position on the channel.
        /// </summary>
        public bool HcmpAddPoint(ushort hcmp, Int32 cmp_pos)
        {
            short result = LTDMC.dmc_hcmp_add_point(this._CardId, hcmp, cmp_pos);
            OutputMethodCall("dmc_hcmp_add_point", result, new object[] { this._CardId, hcmp, cmp_pos });
            return IsOk(result);
        }
        /// <summary>
        /// Increment and Count pass unchanged for the channel's linear setting. The getter returns
        /// the same pair.
        /// </summary>
        public bool HcmpSetLiner(ushort hcmp, Int32 Increment, Int32 Count)
        {
            short result = LTDMC.dmc_hcmp_set_liner(this._CardId, hcmp, Increment, Count);
            OutputMethodCall("dmc_hcmp_set_liner", result, new object[] { this._CardId, hcmp, Increment, Count });
            return IsOk(result);
        }
        public bool HcmpGetLiner(ushort hcmp, ref Int32 Increment, ref Int32 Count)
        {
            short result = LTDMC.dmc_hcmp_get_liner(this._CardId, hcmp, ref Increment, ref Count);
            OutputMethodCall("dmc_hcmp_get_liner", result, new object[] { this._CardId, hcmp, Increment, Count });
            return IsOk(result);
        }
        /// <summary>
        /// Three counters come back through refs, with a report only on failure.
        /// </summary>
        public bool HcmpGetCurrentState(ushort hcmp, ref int remained_points, ref int current_point, ref int runned_points)
        {
            short result = LTDMC.dmc_hcmp_get_current_state(this._CardId, hcmp, ref remained_points, ref current_point, ref runned_points);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_hcmp_get_current_state", result, new object[] { this._CardId, hcmp, remained_points, current_point, runned_points });
                return false;
            }
            return true;
        }
        public bool HcmpClearPoints(ushort hcmp)
        {
            short result = LTDMC.dmc_hcmp_clear_points(this._CardId, hcmp);
            OutputMethodCall("dmc_hcmp_clear_points", result, new object[] { this._CardId, hcmp });
            return IsOk(result);
        }
        /// <summary>
        /// Pin level as the return value; true is returned with no report.
        /// </summary>
        public bool ReadCmpPin(ushort hcmp, ref short value)
        {
            short result = LTDMC.dmc_read_cmp_pin(this._CardId, hcmp);
            value = result;
            return true;
        }
        /// <summary>
        /// on_off is a raw ushort level written to the compare pin.
        /// </summary>
        public bool WriteCmpPin(ushort hcmp, ushort on_off)
        {
            short result = LTDMC.dmc_write_cmp_pin(this._CardId, hcmp, on_off);
            OutputMethodCall("dmc_write_cmp_pin", result, new object[] { this._CardId, hcmp, on_off });
            return IsOk(result);
        }


        /// <summary>
        /// enable becomes 1 or 0. The report shows cmp as the int passed in rather than the ushort
        /// sent.
        /// </summary>
        public bool CompareH2DSetEnable(int cmp, bool enable)
        {
            var result = LTDMC.dmc_hcmp_2d_set_enable(_CardId, (ushort)cmp,(ushort)(enable ?1:0));
            OutputMethodCall("dmc_hcmp_2d_set_enable", result, new object[] { this._CardId, cmp,(ushort)(enable ?1:0)});
            return IsOk(result);
        }
        public bool CompareH2DGetEnable(int cmp, ref bool enable)
        {
            ushort penable = 0;
            var result = LTDMC.dmc_hcmp_2d_get_enable(_CardId, (ushort)cmp, ref penable);
            OutputMethodCall("dmc_hcmp_2d_get_enable", result, new object[] { this._CardId, cmp, penable });
            enable = penable == 0 ? false : true;
            return IsOk(result);
        }
        /// <summary>
        /// Only elements 0 and 1 of axis, source and cmperror are read, so each array needs at
        /// least two entries. Longer arrays have their extra entries ignored.
        /// </summary>
        public bool CompareH2DSetConfigUnit(int cmp, int mode, int[] axis, int[] source, double[] cmperror, bool logic, double time)
        {
            var result=LTDMC.dmc_hcmp_2d_set_config_unit(_CardId, (ushort)cmp, (ushort)mode, (ushort)axis[0], (ushort)source[0], cmperror[0], 
                (ushort)axis[1], (ushort)source[1],cmperror[1],(ushort)(logic?1:0),(int)time);
            OutputMethodCall("dmc_hcmp_2d_set_config_unit", result, new object[] { this._CardId, (ushort)cmp, (ushort)mode, (ushort)axis[0], (ushort)source[0], cmperror[0],
                (ushort)axis[1], (ushort)source[1], cmperror[1], (ushort)(logic?1:0),(int)time});
            return IsOk(result);
        }
        /// <summary>
        /// axis, source and cmperror are filled in place at indexes 0 and 1. They must already hold
        /// at least two entries, since the scratch arrays are sized from them.
        /// </summary>
        public bool CompareH2DGetConfigUnit(int cmp, ref int mode, int[] axis, int[] source, double[] cmperror, ref bool logic, ref double time)
        {
            ushort pmode =0;
            // Scratch arrays in the library's ushort and double types receive the values before
            // they are widened into the caller's int arrays.
            ushort[] paxis = new ushort[axis.Length];
            ushort[] psource = new ushort[source.Length];
            double[] pcmperror = new double[cmperror.Length];
            ushort plogic = 0;
            int ptime = 0;
           
            // Array elements are passed by ref directly, so the library writes into indexes 0 and
            // 1 of the scratch arrays.
            var result=LTDMC.dmc_hcmp_2d_get_config_unit(_CardId, (ushort)cmp, ref pmode, 
                ref paxis[0], ref psource[0],ref pcmperror[0],
                  ref paxis[1],ref psource[1],  ref pcmperror[1], ref plogic,ref ptime);
            OutputMethodCall("dmc_hcmp_2d_get_config_unit", result, new object[] { this._CardId, (ushort)cmp, pmode, 
                paxis[0], psource[0], pcmperror[0],paxis[1],psource[1], pcmperror[1],plogic,ptime});

            // The copy-back runs even if the call failed, so the caller's arrays and refs are
            // overwritten either way. time becomes the returned int as a double.
            mode = (int)pmode;
            axis[0] = (int)paxis[0];
            source[0] = (int)psource[0];
            cmperror[0] = (double)pcmperror[0];
            axis[1] = (int)paxis[1];
            source[1]=(int)psource[1];
            cmperror[1]=(double)pcmperror[1];
            logic=plogic==0?false:true;
            time = (double)ptime;
            return IsOk(result);
        }
        /// <summary>
        /// num is narrowed to ushort; for example 70000 becomes 4464. enable becomes 1 or 0.
        /// </summary>
        public bool CompareH2DSetPWM(int cmp, bool enable, double duty, double freq, int num)
        {
            var result=LTDMC.dmc_hcmp_2d_set_pwmoutput(_CardId, (ushort)cmp, (ushort)(enable?1:0), duty, freq, (ushort)num);
            OutputMethodCall("dmc_hcmp_2d_set_pwmoutput", result, new object[] { this._CardId, cmp, (ushort)(enable?1:0), duty, freq, (ushort)num });
            return IsOk(result);
        }
        /// <summary>
        /// enable is true for any nonzero code. num is widened from the ushort local.
        /// </summary>
        public bool CompareH2DGetPWM(int cmp, ref bool enable, ref double duty, ref double freq, ref int num)
        {
            ushort penable = 0;
            ushort pnum = 0;

            var result=LTDMC.dmc_hcmp_2d_get_pwmoutput(_CardId, (ushort)cmp, ref penable, ref duty, ref freq, ref pnum);
            OutputMethodCall("dmc_hcmp_2d_get_pwmoutput", result, new object[] { this._CardId, cmp, penable, duty, freq, pnum });
            enable = penable == 0 ? false : true;
            num = pnum;

            return IsOk(result);
        }
        /// <summary>
        /// Only pos[0] and pos[1] are sent, so pos needs at least two entries. outbit is narrowed
        /// to ushort.
        /// </summary>
        public bool CompareH2DAddPointUnit(int cmp, double[] pos, int outbit)
        {
            var result=LTDMC.dmc_hcmp_2d_add_point_unit(this._CardId, (ushort)cmp, pos[0], pos[1], (ushort)outbit);
            OutputMethodCall("dmc_hcmp_2d_add_point_unit", result, new object[] { this._CardId, cmp, pos[0], pos[1], outbit });
            return IsOk(result);
        }
        /// <summary>
        /// pos[0] and pos[1] are written by the library through refs. pos needs two entries.
        /// </summary>
        public bool CompareH2DGetStateUnit(int cmp, ref int remained_num, double[] pos, ref int runed_num, ref int state, ref int outbit)
        {
            ushort pstate = 0;
            ushort poutbit = 0;
            var result=LTDMC.dmc_hcmp_2d_get_current_state_unit(_CardId, (ushort)cmp, ref remained_num, ref pos[0], ref pos[1], ref runed_num,
                ref pstate,ref poutbit);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_hcmp_2d_get_current_state_unit", result, new object[] { this._CardId, cmp, 
                    remained_num, pos[0],pos[1],runed_num,pstate,poutbit });
                return false;
            }
            // state and outbit are copied only on success. The counts and positions, written
            // through refs, change regardless.
            state = pstate;
            outbit = poutbit;
            return true;
        }
        /// <summary>
        /// Clears the 2D compare points for the channel.
        /// </summary>
        public bool CompareH2DClearPoint(int cmp)
        {
            var result=LTDMC.dmc_hcmp_2d_clear_points(this._CardId, (ushort)cmp);
            OutputMethodCall("dmc_hcmp_2d_clear_points", result, new object[] { this._CardId, cmp});
            return IsOk(result);
        }
        /// <summary>
        /// Forces the output bit of the 2D compare channel. outbit is narrowed to ushort.
        /// </summary>
        public bool CompareH2DOutput(int cmp, int outbit)
        {
            var result=LTDMC.dmc_hcmp_2d_force_output(this._CardId, (ushort)cmp, (ushort)outbit);
            OutputMethodCall("dmc_hcmp_2d_force_output", result, new object[] { this._CardId, cmp,outbit});
            return IsOk(result);
        }
        #endregion

        #region 输入输出设置与读取
        /// <summary>
        /// Input level as the return value, copied out with true and no report.
        /// </summary>
        public bool ReadInbit(ushort bitno, ref short value)
        {
            short result = LTDMC.dmc_read_inbit(_CardId, bitno);
            value = result;
            return true;
        }
        /// <summary>
        /// Writes one output bit. on_off is the raw level, 0 or 1 in normal use.
        /// </summary>
        public bool WriteOutbit(ushort bitno, ushort on_off)
        {
            short result = LTDMC.dmc_write_outbit(_CardId, bitno, on_off);
            OutputMethodCall("dmc_write_outbit", result, new object[] { this._CardId, bitno, on_off });
            return IsOk(result);
        }
        /// <summary>
        /// Output level read back as the return value, without a status.
        /// </summary>
        public bool ReadOutbit(ushort bitno, ref short value)
        {
            short result = LTDMC.dmc_read_outbit(_CardId, bitno);
            value = result;
            return true;
        }
        /// <summary>
        /// Whole-port read: the uint return carries the bit states of port portno.
        /// </summary>
        public bool ReadInport(ushort portno, ref uint value)
        {
            uint result = LTDMC.dmc_read_inport(_CardId, portno);
            value = result;
            return true;
        }
        public bool ReadOutport(ushort portno , ref uint value)
        {
            uint result = LTDMC.dmc_read_outport(_CardId, portno);
            value = result;
            return true;
        }
        /// <summary>
        /// Writes all bits of the port at once from outport_val.
        /// </summary>
        public bool WriteOutport(ushort portno, uint outport_val)
        {
            short result = LTDMC.dmc_write_outport(_CardId, portno, outport_val);
            OutputMethodCall("dmc_write_outport", result, new object[] { this._CardId, portno, outport_val });
            return IsOk(result);
        }
        /// <summary>
        /// DelayTime is a uint passed unchanged for the delayed output change on bitno.
        /// </summary>
        public bool IOTurnOutDelay(ushort bitno, uint DelayTime)
        {
            short result = LTDMC.dmc_IO_TurnOutDelay(_CardId,bitno,DelayTime);
            OutputMethodCall("dmc_IO_TurnOutDelay", result, new object[] { this._CardId, bitno, DelayTime });
            return IsOk(result);
        }
        /// <summary>
        /// reverse_time is a double passed unchanged.
        /// </summary>
        public bool ReverseOutbit(ushort bitno, double reverse_time)
        {
            short result = LTDMC.dmc_reverse_outbit(_CardId, bitno, reverse_time);
            OutputMethodCall("dmc_reverse_outbit", result, new object[] { this._CardId, bitno, reverse_time });
            return IsOk(result);
        }
        /// <summary>
        /// Sets the counting mode and filter for input bitno.
        /// </summary>
        public bool SetIoCountMode(ushort bitno, ushort mode,double filter)
        {
            short result = LTDMC.dmc_set_io_count_mode(_CardId, bitno, mode, filter);
            OutputMethodCall("dmc_set_io_count_mode", result, new object[] { this._CardId, bitno, mode, filter });
            return IsOk(result);
        }
        public bool GetIoCountMode(ushort bitno, ref ushort mode, ref Double filter)
        {
            short result = LTDMC.dmc_get_io_count_mode(_CardId, bitno, ref mode, ref filter);
            OutputMethodCall("dmc_get_io_count_mode",result, new object[] { this._CardId, bitno,mode,filter});
            return IsOk(result);
        }

        /// <summary>
        /// Preloads the count for input bitno. GetIoCountValue reads it back.
        /// </summary>
        public bool SetIoCountValue(ushort bitno, uint CountValue)
        {
            short result = LTDMC.dmc_set_io_count_value(_CardId, bitno, CountValue);
            OutputMethodCall("dmc_set_io_count_value", result, new object[] { this._CardId, bitno, CountValue });
            return IsOk(result);
        }
        public bool GetIoCountValue(ushort bitno, ref uint CountValue)
        {
            short result = LTDMC.dmc_get_io_count_value(_CardId, bitno, ref CountValue);
            OutputMethodCall("dmc_get_io_count_value", result, new object[] { this._CardId, bitno, CountValue});
            return IsOk(result);
        }
        #endregion

        #region 特殊数字IO控制
        /// <summary>
        /// enable and inp_logic become 1 or 0 before the call.
        /// </summary>
        public bool SetInpMode(ushort axis,bool enable, bool inp_logic)
        {
            ushort enablep = (ushort)(enable ? 1 : 0);
            ushort inp_logicp = (ushort)(inp_logic ? 1 : 0);
            short result = LTDMC.dmc_set_inp_mode(_CardId, axis, enablep, inp_logicp);
            OutputMethodCall("dmc_set_inp_mode", result, new object[] { this._CardId, axis, enablep, inp_logicp });
            return IsOk(result);
        }
        /// <summary>
        /// Nonzero codes read as true. The conversion runs whatever the result.
        /// </summary>
        public bool GetInpMode(ushort axis, ref bool enable, ref bool inp_logic)
        {
            ushort enablep = 0;
            ushort inp_logicp = 0;
            short result = LTDMC.dmc_get_inp_mode(_CardId, axis, ref enablep, ref inp_logicp);
            OutputMethodCall("dmc_get_inp_mode", result, new object[] { this._CardId, axis, enablep, inp_logicp });
            enable = enablep == 0 ? false : true;
            inp_logic = inp_logicp == 0 ? false : true;
            return IsOk(result);
        }
        /// <summary>
        /// ERC settings go as raw codes: enable, logic, width and off time.
        /// </summary>
        public bool SetErcMode(ushort axis, ushort enable, ushort erc_logic, ushort erc_width,ushort erc_off_time)
        {
            short result = LTDMC.dmc_set_erc_mode(_CardId, axis, enable, erc_logic, erc_width, erc_off_time);
            OutputMethodCall("dmc_set_erc_mode", result, new object[] { this._CardId, axis, enable, erc_logic, erc_width, erc_off_time });
            return IsOk(result);
        }
        public bool GetErcMode(ushort axis, ref ushort enable, ref ushort erc_logic, ref ushort erc_width, ref ushort erc_off_time)
        {
            short result = LTDMC.dmc_get_erc_mode(_CardId, axis, ref enable,ref erc_logic, ref erc_width, ref erc_off_time);
            OutputMethodCall("dmc_get_erc_mode", result, new object[] { this._CardId, axis,  enable, erc_logic, erc_width, erc_off_time });
            return IsOk(result);
        }
        /// <summary>
        /// The alarm action argument is fixed at 0, so only enable and logic are chosen by the
        /// caller.
        /// </summary>
        public bool SetAlmMode(ushort axis, bool enable, bool alm_logic)
        {
            ushort enablep = (ushort)(enable ? 1 : 0);
            ushort alm_logicp = (ushort)(alm_logic ? 1 : 0);
            ushort alm_actionp = 0;
            short result = LTDMC.dmc_set_alm_mode(_CardId, axis, enablep, alm_logicp, alm_actionp);
            OutputMethodCall("dmc_set_alm_mode", result, new object[] { this._CardId, axis, enablep, alm_logicp, alm_actionp });
            return IsOk(result);
        }
        /// <summary>
        /// The returned action code is reported and then discarded.
        /// </summary>
        public bool GetAlmMode(ushort axis, ref bool enable, ref bool alm_logic)
        {
            ushort enablep = 0;
            ushort alm_logicp = 0;
            ushort alm_actionp = 0;
            short result = LTDMC.dmc_get_alm_mode(_CardId, axis, ref enablep, ref alm_logicp, ref alm_actionp);
            OutputMethodCall("dmc_get_alm_mode", result, new object[] { this._CardId, axis, enablep, alm_logicp, alm_actionp });
            enable = enablep == 0 ? false : true;
            alm_logic = alm_logicp == 0 ? false : true;
            return IsOk(result);
        }
        /// <summary>
        /// Writes the servo-on pin level for the axis.
        /// </summary>
        public bool WriteSevonPin(ushort axis, ushort on_off)
        {
            short result = LTDMC.dmc_write_sevon_pin(_CardId, axis, on_off);
            OutputMethodCall("dmc_write_sevon_pin", result, new object[] { this._CardId, axis, on_off });
            return IsOk(result);
        }
        /// <summary>
        /// Pin level as the return value with no status check.
        /// </summary>
        public bool ReadSevonPin(ushort axis, ref short value)
        {
            short result = LTDMC.dmc_read_sevon_pin(_CardId, axis);
            value = result;
            return true;
        }
        public bool WriteErcPin(ushort axis, ushort sel)
        {
            short result = LTDMC.dmc_write_erc_pin(_CardId, axis, sel);
            OutputMethodCall("dmc_write_erc_pin", result, new object[] { this._CardId, axis, sel });
            return IsOk(result);
        }
        /// <summary>
        /// ERC pin level read the same way as the servo-on pin.
        /// </summary>
        public bool ReadErcPin(ushort axis, ref short value)
        {
            short result = LTDMC.dmc_read_erc_pin(_CardId, axis);
            value = result;
            return true;
        }


        /// <summary>
        /// Unlike the other pin reads, this one reports the call, passing the pin level where a
        /// status code would go. It still returns true.
        /// </summary>
        public bool ReadRdyPin(ushort axis, ref short value)
        {
            short result = LTDMC.dmc_read_rdy_pin(_CardId, axis);
            OutputMethodCall("dmc_read_rdy_pin", result, new object[] { this._CardId, axis });
            value = result;
            return true;
        }   
        #endregion

        #region 驱动器使能
        /// <summary>
        /// on_off is a raw enable code for the drive of the axis.
        /// </summary>
        public bool SetSevon(ushort axis, ushort on_off)
        {
            short result = LTDMC.dmc_set_sevon_enable(_CardId, axis, on_off);
            OutputMethodCall("dmc_set_sevon_enable", result, new object[] { this._CardId, axis, on_off });
            return IsOk(result);
        }
        /// <summary>
        /// The enable state is the return value, copied out with true.
        /// </summary>
        public bool GetSevon(ushort axis, ref short value)
        {
            short result = LTDMC.dmc_get_sevon_enable(_CardId, axis);
            value = result;
            return true;
        }

        #endregion

        #region 传统固高中看不到的指令
        /// <summary>
        /// Speed as a double return value with no status; true is returned regardless.
        /// </summary>
        public bool ReadCurrentSpeed(ushort axis, ref double value)
        {
            double result = LTDMC.dmc_read_current_speed(this._CardId, axis);
            value = result;
            return true;
        }
        /// <summary>
        /// Command position as the return value. SetPosition overwrites it.
        /// </summary>
        public bool GetPosition(ushort axis, ref Int32 value)
        {
            int result = LTDMC.dmc_get_position(this._CardId, axis);
            value = result;
            return true;
        }
        public bool SetPosition(ushort axis, Int32 current_position)
        {
            short result = LTDMC.dmc_set_position(this._CardId, axis, current_position);
            OutputMethodCall("dmc_set_position", result, new object[] { this._CardId, axis, current_position });
            return IsOk(result);
        }
        /// <summary>
        /// Target position read as the return value.
        /// </summary>
        public bool GetTargetPosition(ushort axis, ref Int32 value)
        {
            Int32 result = LTDMC.dmc_get_target_position(_CardId, axis);
            value = result;
            return true;
        }
        /// <summary>
        /// The done state is the return value itself, so callers test value rather than the bool
        /// result.
        /// </summary>
        public bool CheckDone(ushort axis, ref short value)
        {
            short result = LTDMC.dmc_check_done(_CardId, axis);
            value = result;
            return true;
        }
        /// <summary>
        /// Same done check as CheckDone, for coordinate system crd.
        /// </summary>
        public bool CheckDoneMulticoor(ushort crd, ref short value)
        {
            short result = LTDMC.dmc_check_done_multicoor(_CardId, crd);
            value = result;
            return true;
        }
        /// <summary>
        /// The uint return is the axis I/O status as a bit field, copied whole.
        /// </summary>
        public bool AxisIoStatus(ushort axis, ref uint value)
        {
            uint result = LTDMC.dmc_axis_io_status(this._CardId, axis);
            value = result;
            return true;
        }
        /// <summary>
        /// stop_mode is a raw code that picks how the axis stops.
        /// </summary>
        public bool Stop(ushort axis, ushort stop_mode)
        {
            short result = LTDMC.dmc_stop(this._CardId, axis, stop_mode);
            OutputMethodCall("dmc_stop", result, new object[] { this._CardId, axis, stop_mode });
            return IsOk(result);
        }

        /// <summary>
        /// Stops coordinate system crd with a raw stop_mode code.
        /// </summary>
        public bool StopMulticoor(ushort crd, ushort stop_mode)
        {
            short result = LTDMC.dmc_stop_multicoor(this._CardId, crd, stop_mode);
            OutputMethodCall("dmc_stop_multicoor", result, new object[] { this._CardId, crd, stop_mode });
            return IsOk(result);
        }
        /// <summary>
        /// Card-wide emergency stop: it takes no axis and affects whatever the library stops for
        /// this card.
        /// </summary>
        public bool EmgStop()
        {
            short result = LTDMC.dmc_emg_stop(_CardId);
            OutputMethodCall("dmc_emg_stop", result, new object[] { this._CardId });
            return IsOk(result);
        }

        /// <summary>
        /// factor is a double and error an Int32 tolerance, both passed unchanged.
        /// </summary>
        public bool SetFactorError(ushort axis, double factor, Int32 error)
        {
            short result = LTDMC.dmc_set_factor_error(this._CardId, axis, factor, error);
            OutputMethodCall("dmc_set_factor_error", result, new object[] { this._CardId, axis, factor, error });
            return IsOk(result);
        }
        public bool GetFactorError(ushort axis, ref double factor, ref Int32 error)
        {
            short result = LTDMC.dmc_get_factor_error(this._CardId, axis, ref factor, ref error);
            OutputMethodCall("dmc_get_factor_error", result, new object[] { this._CardId, axis, factor, error });
            return IsOk(result);
        }

        /// <summary>
        /// The return value is the check result. It is reported and copied out, and true is
        /// returned.
        /// </summary>
        public bool CheckSuccessPulse(ushort axis ,ref short value)
        {
            short result = LTDMC.dmc_check_success_pulse(this._CardId, axis);
            OutputMethodCall("dmc_check_success_pulse", result, new object[] { this._CardId, axis });
            value = result;
            return true;
        }
        public bool CheckSuccessEncoder(ushort axis, ref short value)
        {
            short result = LTDMC.dmc_check_success_encoder(this._CardId, axis);
            OutputMethodCall("dmc_check_success_encoder", result, new object[] { this._CardId, axis });
            value = result;
            return true;
        }
        /// <summary>
        /// Link state comes back through the ref with no report.
        /// </summary>
        public bool LinkState(ref ushort State)
        { 
            short result =LTDMC.dmc_LinkState(this._CardId,ref State);
            return IsOk(result);
        }
        #endregion

        #region CAN指令
        /// <summary>
        /// 设置控制器 CAN 的工作状态
        /// </summary>
        /// <param name="NodeNum">CAN 设备节点编号, 默认为 0</param>
        /// <param name="state">控制器 CAN 工作状态0关闭1正常2终止总线</param>
        /// <param name="Baud">CAN 波特率(单位:Kbps)</param>
        /// <returns></returns>
        public bool SetCanState(ushort NodeNum, ushort state, ushort Baud)
        {
            // state and Baud are raw codes, as documented above.
            short result = LTDMC.dmc_set_can_state(this._CardId, NodeNum, state, Baud);
            OutputMethodCall("dmc_set_can_state", result, new object[] { this._CardId, NodeNum, state, Baud });
            return IsOk(result);
        }
        /// <summary>
        /// 获取控制器 CAN 的工作状态
        /// </summary>
        /// <param name="NodeNum">CAN 设备节点编号, 默认为 0</param>
        /// <param name="state">控制器 CAN 工作状态0关闭1正常2终止总线</param>
        /// <returns></returns>
        public bool GetCanState(ref ushort NodeNum, ref ushort state)
        {
            // Reports only on failure. NodeNum and state come back through refs.
            short result = LTDMC.dmc_get_can_state(this._CardId, ref NodeNum, ref state);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_get_can_state", result, new object[] { this._CardId, NodeNum, state });
                return false;
            }
            return true;
        }
        /// <summary>
        /// 写 CAN 总线 24 路输出端口
        /// </summary>
        /// <param name="bitno">IO 编号为(0~23)</param>
        /// <param name="on_off">on_off = 1:表示输出 1:表示输出 0</param>
        /// <returns></returns>
        public bool WriteCanOutbit(ushort Node, ushort bitno, ushort on_off)
        {
            // The Node argument selects the CAN node in addition to the card.
            short result = LTDMC.dmc_write_can_outbit(this._CardId, Node, bitno, on_off);
            OutputMethodCall("dmc_write_can_outbit", result, new object[] { this._CardId, Node, bitno, on_off });
            return IsOk(result);
        }
        /// <summary>
        /// 读 CAN 总线 24 路输出端口状态
        /// </summary>
        /// <param name="bitno">bitno:IO 索引号(0~23)</param>
        /// <param name="value"> 返回IO电平：0：低电平 1：高电平</param>
        /// <returns></returns>
        public bool ReadCanOutbit(ushort Node, ushort bitno, ref short value)
        {
            // The level is the return value, with no status check.
            short result = LTDMC.dmc_read_can_outbit(this._CardId, Node, bitno);
            value = result;
            return true;
        }

        /// <summary>
        /// 读 CAN 总线 24 路输入端口
        /// </summary>
        /// <param name="bitno">bitno:IO 索引号(0~23)</param>
        /// <param name="value">返回IO电平：0：低电平 1：高电平</param>
        /// <returns></returns>
        public bool ReadCanInbit(ushort Node, ushort bitno, ref Int16 value)
        {
            short result = LTDMC.dmc_read_can_inbit(this._CardId, Node, bitno);
            value = result;
            return true;
        }

        /// <summary>
        /// 写 CAN 总线 24 路输出端口
        /// </summary>
        /// <param name="PortNo">PortNo:端口号(取值　0)</param>
        /// <param name="outport_val">outport_val	24 个 IO 端口状态 bit0～bit23 对应 IO 端口 0～23 的输
        /// 出电平状态  此数据范围为： 0～0xFFFFFF</param>
        /// <returns></returns>
        public bool WriteCanOutport(ushort Node, ushort PortNo, uint outport_val)
        {
            // outport_val carries all 24 bits at once.
            short result = LTDMC.dmc_write_can_outport(this._CardId, Node, PortNo, outport_val);
            OutputMethodCall("dmc_write_can_outport", result, new object[] {this._CardId,Node,PortNo,outport_val });
            return IsOk(result);
        }
        /// <summary>
        /// 读 CAN总线 24 路输出端口状态
        /// </summary>
        /// <param name="node">设备节点编号,普通运动为: 0; 轴扩展板卡：1~8; IO 扩展板卡:1~8; 远程模块１～
        /// 62(功能禁止请置 0)</param>
        /// <param name="value">返回24个IO端口状态，bit0～bit23对应IO端口0～23的输出电平状态, 此数据范围为：0～0xFFFFFF</param>
        /// <returns></returns>
        public bool ReadCanOutport(ushort Node, ushort bitno, ref uint value)
        {
            // The parameter named bitno is passed where the library takes the port number.
            uint result = LTDMC.dmc_read_can_outport(this._CardId, Node, bitno);
            value = result;
            return true;
        }
        /// <summary>
        /// 读 CAN 总线 24 路输入端口状态
        /// </summary>
        /// <param name="node">设备节点编号,普通运动为: 0; 轴扩展板卡：1~8; IO 扩展板卡:1~8; 远程模块１～
        /// 62(功能禁止请置 0)</param>
        /// <returns>返回24 个IO 端口状态，bit0～bit23对应IO 端口0～23 的输入电平状态,此数据范围为：0～0xFFFFFF</returns>
        public bool ReadCanInport(ushort Node, ushort bitno, ref uint value)
        {
            // Like ReadCanOutport, the second ushort is the port argument and the uint return
            // holds the bit states.
            uint result = LTDMC.dmc_read_can_inport(this._CardId, Node, bitno);
            value = result;
            return true;
        }

        /// <summary>
        /// 获取最后一次总线错误码
        /// </summary>
        /// <param name="Errcode">最后一次总线错误码</param>
        /// <returns></returns>
        public bool GetCanErrCode(ref ushort Errcode)
        {
            // Reports only on failure; Errcode comes back through the ref.
            short result = LTDMC.dmc_get_can_errcode(this._CardId, ref Errcode);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_get_can_errcode", result, new object[] { this._CardId, Errcode });
                return false;
            }
            return true;
        }
        #endregion
       
       #region     NMC专用函数
        /// <summary>
        /// Sets a DA output on a bus node by node id and channel.
        /// </summary>
        public bool NMCSetDAOutput(ushort nodeid, ushort channel, double value)
        {
            short result = LTDMC.nmc_set_da_output(this._CardId, nodeid, channel, value);
            OutputMethodCall("nmc_set_da_output", result, new object[] { this._CardId, nodeid, channel, value });
            return IsOk(result);
        }
        /// <summary>
        /// DA value read back from a bus node, with a report only on failure.
        /// </summary>
        public bool NMCGetDAOutput(ushort nodeid, ushort channel, ref double value)
        {
            short result = LTDMC.nmc_get_da_output(this._CardId, nodeid, channel, ref value);
            if (!IsOk(result))
            {
                OutputMethodCall("nmc_get_da_output", result, new object[] { this._CardId, nodeid, channel, value });
                return false;
            }
            return true;
        }
        /// <summary>
        /// AD input read from a bus node, with a report only on failure.
        /// </summary>
        public bool NMCGetADInput(ushort nodeid, ushort channel, ref double value)
        {
            short result = LTDMC.nmc_get_ad_input(this._CardId, nodeid, channel, ref value);
            if (!IsOk(result))
            {
                OutputMethodCall("nmc_get_ad_input", result, new object[] { this._CardId, nodeid, channel, value });
                return false;
            }
            return true;
        }
        /// <summary>
        /// The trailing library argument is fixed at 0. Only the mode is chosen by the caller.
        /// </summary>
        public bool NMCSetADMode(ushort nodeid, ushort channel, ushort mode)
        {
            short result = LTDMC.nmc_set_ad_mode(this._CardId, nodeid, channel, mode, 0);
            OutputMethodCall("nmc_set_ad_mode", result, new object[] { this._CardId, nodeid, channel, mode, 0 });
            return IsOk(result);
        }
        /// <summary>
        /// The same fixed 0 is passed when reading the AD mode back.
        /// </summary>
        public bool NMCGetADMode(ushort nodeid, ushort channel, ref ushort mode)
        {
            short result = LTDMC.nmc_get_ad_mode(this._CardId, nodeid, channel, ref mode, 0);
            OutputMethodCall("nmc_get_ad_mode", result, new object[] { this._CardId, nodeid, channel, mode, 0 });
            return IsOk(result);
        }
        /// <summary>
        /// Passes the port and node numbers for the flash write.
        /// </summary>
        public bool NMCWriteToFlash(ushort portnum, ushort nodenum)
        {
            short result = LTDMC.nmc_write_to_flash(this._CardId, portnum, nodenum);
            OutputMethodCall("nmc_write_to_flash", result, new object[] { this._CardId, portnum, nodenum });
            return IsOk(result);
        }
        #endregion
       
       #region 安全串口校验

        /// <summary>
        /// The string goes straight to the library. The same string appears in the report.
        /// </summary>
        public bool WriteSn(string new_sn)
        {
            short result = LTDMC.dmc_write_sn(_CardId, new_sn);
            OutputMethodCall("dmc_write_sn", result, new object[] { this._CardId, new_sn });
            return IsOk(result);
            
        }
        /// <summary>
        /// The result of the check is judged only through IsOk.
        /// </summary>
        public bool CheckSn(string check_sn)
        {
            short result = LTDMC.dmc_check_sn(_CardId, check_sn);
            OutputMethodCall("dmc_check_sn", result, new object[] { this._CardId, check_sn });
            return IsOk(result);
        }
        #endregion

        #region 调试模式

        /// <summary>
        /// No card id is passed to the library, although the report includes one. The debug setting
        /// is therefore not tied to this card by the call.
        /// </summary>
        public bool SetDebugMode(ushort mode,string FileName)
        {
            short result = LTDMC.dmc_set_debug_mode(mode,FileName);
            OutputMethodCall("dmc_set_debug_mode", result, new object[] { this._CardId, mode, FileName });
            return IsOk(result);
        }
        /// <summary>
        /// FileName is a caller-supplied native pointer that the library is handed directly. The
        /// report shows the pointer, not its contents.
        /// </summary>
        public bool GetDebugMode(ref ushort mode, IntPtr FileName)
        {
            
            short result = LTDMC.dmc_get_debug_mode(ref mode, FileName);
            OutputMethodCall("dmc_get_debug_mode", result, new object[] { this._CardId, mode, FileName });
            return IsOk(result);
        }

        /// <summary>
        /// The run mode comes back through the ref, with no report.
        /// </summary>
        public bool GetAxisRunMode(ushort axis, ref ushort run_mode)
        {
            short result = LTDMC.dmc_get_axis_run_mode(_CardId, axis,ref run_mode);
            return IsOk(result);
        }

        #endregion

        #region 轨迹跟踪
        /// <summary>
        /// enable is a raw ushort code for per-axis tracing.
        /// </summary>
        public bool SetTrace(ushort axis, ushort enable)
        {
            short result = LTDMC.dmc_set_trace(_CardId, axis, enable);
            OutputMethodCall("dmc_set_trace", result, new object[] { this._CardId, axis,enable});
            return IsOk(result);
        }
        public bool GetTrace(ushort axis, ref ushort enable)
        {
            short result = LTDMC.dmc_get_trace(_CardId, axis, ref enable);
            OutputMethodCall("dmc_get_trace", result, new object[] { this._CardId,axis,enable});
            return IsOk(result);
        }
        /// <summary>
        /// time and data are caller-allocated arrays. ReceiveSize and remain_num come back through
        /// refs, so callers can keep reading until nothing remains.
        /// </summary>
        public bool ReadTraceData(ushort  axis, ushort data_option, ref int ReceiveSize, double[] time, double[] data, ref  int remain_num)
        {
            short result = LTDMC.dmc_read_trace_data(_CardId,axis, data_option, ref ReceiveSize, time, data, ref remain_num);
            OutputMethodCall("dmc_read_trace_data",result,new object[]{_CardId,axis,data_option,ReceiveSize,time,data,remain_num});
            return IsOk(result);
        }
       
        #endregion
      
       #region 当量转换

        /// <summary>
        /// Sets the axis equivalent. The _unit methods below take values in units rather than
        /// integer counts.
        /// </summary>
        public bool SetEquiv(ushort axis, double equiv)
        {
            short result = LTDMC.dmc_set_equiv(_CardId, axis, equiv);
            OutputMethodCall("dmc_set_equiv",result,new object[]{_CardId,axis,equiv});
            return IsOk(result);
        }
        public bool GetEquiv(ushort axis, ref double equiv)
        {
            short result = LTDMC.dmc_get_equiv(_CardId, axis, ref equiv);
            OutputMethodCall("dmc_get_equiv", result, new object[] { _CardId, axis, equiv });
            return IsOk(result);
        }
        /// <summary>
        /// backlash is a double in units.
        /// </summary>
        public bool SetBacklashUnit(ushort axis, double backlash)
        {
            short result = LTDMC.dmc_set_backlash_unit(_CardId, axis, backlash);
            OutputMethodCall("dmc_set_backlash_unit", result, new object[] { _CardId, axis, backlash });
            return IsOk(result);
        }
        public bool GetBacklashUnit(ushort axis, ref double backlash)
        {
            short result = LTDMC.dmc_get_backlash_unit(_CardId, axis, ref backlash);
            OutputMethodCall("dmc_get_backlash_unit", result, new object[] { _CardId, axis, backlash });
            return IsOk(result);
        }
        /// <summary>
        /// Sets the position in units, the unit form of SetPosition.
        /// </summary>
        public bool SetPositionUnit(ushort axis, double pos)
        {
            short result = LTDMC.dmc_set_position_unit(_CardId, axis, pos);
            OutputMethodCall("dmc_set_position_unit", result, new object[] { _CardId, axis, pos });
            return IsOk(result);
        }
        /// <summary>
        /// Unit position read with no report on either path.
        /// </summary>
        public bool GetPositionUnit(ushort axis, ref double pos)
        {
            short result = LTDMC.dmc_get_position_unit(_CardId, axis,ref pos);
            return IsOk(result);
        }
        /// <summary>
        /// Sets the encoder value in units.
        /// </summary>
        public bool SetEncoderUnit(ushort axis, double pos)
        {
            short result = LTDMC.dmc_set_encoder_unit(_CardId, axis, pos);
            OutputMethodCall("dmc_set_encoder_unit", result, new object[] { _CardId, axis, pos});
            return IsOk(result);
        }
        /// <summary>
        /// Unit encoder read with no report.
        /// </summary>
        public bool GetEncoderUnit(ushort axis, ref double pos)
        {
            short result = LTDMC.dmc_get_encoder_unit(_CardId, axis, ref pos);
            return IsOk(result);

        }
        /// <summary>
        /// Unit-based point move with a double distance, whereas Pmove takes Int32.
        /// </summary>
        public bool PmoveUnit(ushort axis, double Dist, ushort posi_mode)
        {
            short result = LTDMC.dmc_pmove_unit(_CardId, axis, Dist, posi_mode);
            OutputMethodCall("dmc_pmove_unit", result, new object[] {_CardId,axis,Dist,posi_mode });
            return IsOk(result);
        }

        /// <summary>
        /// Same arguments as PmoveUnit, calling the t-profile entry.
        /// </summary>
        public bool TPmoveUnit(ushort axis, double Dist, ushort posi_mode)
        {
            short result = LTDMC.dmc_t_pmove_unit(_CardId, axis, Dist, posi_mode);
            OutputMethodCall("dmc_t_pmove_unit", result, new object[] { _CardId, axis, Dist, posi_mode });
            return IsOk(result);
        }
        /// <summary>
        /// Extended t-profile variant with the same arguments.
        /// </summary>
        public bool ExTPmoveUnit(ushort axis, double Dist, ushort posi_mode)
        {
            short result = LTDMC.dmc_ex_t_pmove_unit(_CardId, axis, Dist, posi_mode);
            OutputMethodCall("dmc_ex_t_pmove_unit", result, new object[] { _CardId, axis, Dist, posi_mode });
            return IsOk(result);
        }
        /// <summary>
        /// S-profile variant with the same arguments. ExSPmoveUnit is its extended counterpart.
        /// </summary>
        public bool SPmoveUnit(ushort axis, double Dist, ushort posi_mode)
        {
            short result = LTDMC.dmc_s_pmove_unit(_CardId, axis, Dist, posi_mode);
            OutputMethodCall("dmc_s_pmove_unit", result, new object[] { _CardId, axis, Dist, posi_mode });
            return IsOk(result);
        }
        /// <summary>
        /// S速度曲线单轴运动
        /// </summary>
        /// <param name="axis"></param>
        /// <param name="Dist"></param>
        /// <param name="posi_mode"></param>
        /// <returns></returns>
        public bool ExSPmoveUnit(ushort axis, double Dist, ushort posi_mode)
        {
            short result = LTDMC.dmc_ex_s_pmove_unit(_CardId, axis, Dist, posi_mode);
            OutputMethodCall("dmc_ex_s_pmove_unit", result, new object[] { _CardId, axis, Dist, posi_mode });
            return IsOk(result);

        }

        /// <summary>
        /// Target_Pos holds doubles in units. AxisNum and AxisList must agree, since neither is
        /// checked here.
        /// </summary>
        public bool LineUnit(ushort Crd, ushort AxisNum, ushort[] AxisList, double[] Target_Pos, ushort posi_mode)
        {
            short result = LTDMC.dmc_line_unit(_CardId, Crd, AxisNum, AxisList, Target_Pos, posi_mode);
            OutputMethodCall("dmc_line_unit", result, new object[] { _CardId, Crd, AxisNum, AxisList, Target_Pos, posi_mode });
            return IsOk(result);
        }

        /// <summary>
        /// Circle is an int passed with the centre and direction. Cen_Pos and Target_Pos are
        /// parallel to AxisList.
        /// </summary>
        public bool ArcMoveCenterUnit(ushort Crd, ushort AxisNum, ushort[] AxisList,
            double[] Target_Pos, double[] Cen_Pos, ushort Arc_Dir, int Circle, ushort posi_mode)
        {
            short result = LTDMC.dmc_arc_move_center_unit(_CardId, Crd, AxisNum, AxisList,
                Target_Pos,Cen_Pos, Arc_Dir,Circle, posi_mode);
            OutputMethodCall("dmc_arc_move_center_unit", result, new object[] { _CardId, Crd,AxisNum,AxisList,Target_Pos,Cen_Pos,Arc_Dir,
                Circle, posi_mode});
            return IsOk(result);
        }

        /// <summary>
        /// Radius form of the arc: a single Arc_Radius replaces the centre array.
        /// </summary>
        public bool ArcMoveRadiusUnit(ushort Crd, ushort AxisNum, ushort[] AxisList,
          double[] Target_Pos,double Arc_Radius, ushort Arc_Dir, int Circle, ushort posi_mode)
        {
            short result = LTDMC.dmc_arc_move_radius_unit(_CardId, Crd, AxisNum, AxisList,
                Target_Pos, Arc_Radius, Arc_Dir, Circle, posi_mode);
            OutputMethodCall("dmc_arc_move_radius_unit", result, new object[] { _CardId, Crd, AxisNum, AxisList,Target_Pos, Arc_Radius,
                Arc_Dir, Circle, posi_mode});
            return IsOk(result);
        }
        /// <summary>
        /// Three-point form: Mid_Pos gives the intermediate point on the arc.
        /// </summary>
        public bool ArcMove3pointsUnit(ushort Crd, ushort AxisNum, ushort[] AxisList,
            double[] Target_Pos, double[] Mid_Pos, int Circle, ushort posi_mode)
        {
            short result = LTDMC.dmc_arc_move_3points_unit(_CardId, Crd, AxisNum, AxisList,
                Target_Pos, Mid_Pos, Circle, posi_mode);
            OutputMethodCall("dmc_arc_move_3points_unit", result, new object[] { _CardId, Crd, AxisNum, AxisList,Target_Pos,
                Mid_Pos, Circle, posi_mode});
            return IsOk(result);
        }
        /// <summary>
        /// Speed in units through the ref, reported only on failure.
        /// </summary>
        public bool ReadCurrentSpeedUnit(ushort Axis, ref double current_speed)
        {
            short result = LTDMC.dmc_read_current_speed_unit(_CardId,Axis,ref current_speed);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_read_current_speed_unit", result, new object[]{_CardId,Axis,current_speed});
                return false;
            }
            return true;
        }
        /// <summary>
        /// Vector profile in units for coordinate system Crd, with the same five-double order as
        /// SetProfile.
        /// </summary>
        public bool SetVectorProfileUnit(ushort Crd, double Min_Vel, double Max_Vel, double Tacc, double Tdec, double Stop_Vel)
        {
            short result = LTDMC.dmc_set_vector_profile_unit(_CardId, Crd, Min_Vel, Max_Vel, Tacc, Tdec, Stop_Vel);
            OutputMethodCall("dmc_set_vector_profile_unit", result, new object[] { _CardId, Crd, Min_Vel, Max_Vel, Tacc, Tdec, Stop_Vel });
            return IsOk(result);
        }
        public bool GetVectorProfileUnit(ushort Crd, ref double Min_Vel, ref double Max_Vel, ref double Tacc, ref double Tdec, ref double Stop_Vel)
        {
            short result = LTDMC.dmc_get_vector_profile_unit(_CardId, Crd, ref Min_Vel, ref Max_Vel, ref Tacc, ref Tdec, ref Stop_Vel);
            OutputMethodCall("dmc_get_vector_profile_unit", result, new object[] { _CardId, Crd, Min_Vel, Max_Vel, Tacc, Tdec, Stop_Vel});
            return IsOk(result);

        }
        /// <summary>
        /// Unit version of SetProfile with the same argument order.
        /// </summary>
        public bool SetProfileUnit(ushort Axis, double Min_Vel, double Max_Vel, double Tacc, double Tdec, double Stop_Vel)
        {
            short result = LTDMC.dmc_set_profile_unit(_CardId, Axis, Min_Vel, Max_Vel, Tacc, Tdec, Stop_Vel);
            OutputMethodCall("dmc_set_profile_unit", result, new object[] { _CardId, Axis, Min_Vel, Max_Vel, Tacc, Tdec, Stop_Vel });
            return IsOk(result);
        }
        public bool GetProfileUnit(ushort Axis, ref double Min_Vel, ref double Max_Vel, ref double Tacc, ref double Tdec, ref double Stop_Vel)
        {
            short result = LTDMC.dmc_get_profile_unit(_CardId, Axis, ref Min_Vel, ref Max_Vel, ref Tacc, ref Tdec, ref Stop_Vel);
            OutputMethodCall("dmc_get_profile_unit", result, new object[] { _CardId, Axis, Min_Vel, Max_Vel, Tacc,Tdec,Stop_Vel});
            return IsOk(result);
        }
        /// <summary>
        /// Reset and update take one double position in units and call different entries.
        /// </summary>
        public bool ResetTargetPositionUnit(ushort Axis, double New_Pos)
        {
            short result = LTDMC.dmc_reset_target_position_unit(_CardId, Axis, New_Pos);
            OutputMethodCall("dmc_reset_target_position_unit", result, new object[] { _CardId, Axis, New_Pos});
            return IsOk(result);
        }
        public bool UpdateTargetPositionUnit(ushort Axis, double New_Pos)
        {
            short result = LTDMC.dmc_update_target_position_unit(_CardId, Axis, New_Pos);
            OutputMethodCall("dmc_update_target_position_unit", result, new object[] { _CardId, Axis, New_Pos });
            return IsOk(result);
        }
        /// <summary>
        /// New_Vel and Taccdec are passed unchanged.
        /// </summary>
        public bool ChangeSpeedUnit(ushort Axis, double New_Vel, double Taccdec)
        {
            short result = LTDMC.dmc_change_speed_unit(_CardId, Axis, New_Vel, Taccdec);
            OutputMethodCall("dmc_change_speed_unit", result, new object[] { _CardId, Axis, New_Vel, Taccdec});
            return IsOk(result);
        }
        #endregion

        #region 4-4-32 连续插补
        /// <summary>
        /// Opens a continuous-path list for Crd over AxisList. The Conti* segment calls below add
        /// to this list, and CloseList ends it.
        /// </summary>
        public bool ContiOpenList(ushort Crd, ushort AxisNum, ushort[] AxisList)
        {
            short result = LTDMC.dmc_conti_open_list(_CardId, Crd, AxisNum, AxisList);
            OutputMethodCall("dmc_conti_open_list", result, new object[] { _CardId, Crd, AxisNum, AxisList});
            return IsOk(result);
        }
        public bool ContiCloseList(ushort Crd)
        {
            short result = LTDMC.dmc_conti_close_list(_CardId, Crd);
            OutputMethodCall("dmc_conti_close_list", result, new object[] { _CardId, Crd});
            return IsOk(result);
        }
        /// <summary>
        /// stop_mode picks how the running list stops. PauseList and StartList are separate calls.
        /// </summary>
        public bool ContiStopList(ushort Crd, ushort stop_mode)
        {
            short result = LTDMC.dmc_conti_stop_list(_CardId, Crd, stop_mode);
            OutputMethodCall("dmc_conti_stop_list", result, new object[] { _CardId, Crd, stop_mode});
            return IsOk(result);
        }
        public bool ContiPauseList(ushort Crd)
        {
            short result = LTDMC.dmc_conti_pause_list(_CardId, Crd);
            OutputMethodCall("dmc_conti_pause_list", result, new object[] { _CardId, Crd});
            return IsOk(result);
        }
        public bool ContiStartList(ushort Crd)
        {
            short result = LTDMC.dmc_conti_start_list(_CardId, Crd);
            OutputMethodCall("dmc_conti_start_list", result, new object[] { _CardId, Crd});
            return IsOk(result);
        }
        /// <summary>
        /// Free space is the return value, copied out with true.
        /// </summary>
        public bool ContiRemainSpace(ushort Crd, ref int value)
        {
            int result = LTDMC.dmc_conti_remain_space(_CardId, Crd);

            value = result;
            return true;
        }
        /// <summary>
        /// Current segment mark as the return value. It matches the mark values given when segments
        /// are added.
        /// </summary>
        public bool ContiReadCurrentMark(ushort Crd, ref int value)
        {
            int result = LTDMC.dmc_conti_read_current_mark(_CardId, Crd);
            value = result;
            return true;
        }
        /// <summary>
        /// enable is a raw ushort for blending on the list.
        /// </summary>
        public bool ContiSetBlend(ushort Crd, ushort enable)
        {
            short result = LTDMC.dmc_conti_set_blend(_CardId, Crd, enable);
            OutputMethodCall("dmc_conti_set_blend", result, new object[] { _CardId, Crd, enable});
            return IsOk(result);
        }       
        public bool ContiGetBlend(ushort Crd, ref ushort enable)
        {
            short result = LTDMC.dmc_conti_get_blend(_CardId, Crd, ref enable);
            OutputMethodCall("dmc_conti_get_blend", result, new object[] { _CardId, Crd,enable});
            return IsOk(result);
        }
        /// <summary>
        /// Sets, for Crd, whether lookahead ends at zero velocity.
        /// </summary>
        public bool ContiSetLookaheadEndVelZero(ushort Crd, ushort enable)
        {
            short result = LTDMC.dmc_conti_set_lookahead_end_vel_zero(_CardId, Crd, enable);
            OutputMethodCall("dmc_conti_set_lookahead_end_vel_zero", result, new object[] { _CardId, Crd, enable});
            return IsOk(result);
        }
        /// <summary>
        /// Profile in units for the continuous list, in the usual five-double order.
        /// </summary>
        public bool ContiSetProfileUnit(ushort Crd, double Min_Vel, double Max_vel, double Tacc, double Tdec, double Stop_Vel)
        {
            short result = LTDMC.dmc_conti_set_profile_unit(_CardId, Crd, Min_Vel, Max_vel, Tacc, Tdec, Stop_Vel);
            OutputMethodCall("dmc_conti_set_profile_unit", result, new object[] { _CardId, Crd, Min_Vel, Max_vel, Tacc, Tdec, Stop_Vel });
            return IsOk(result);

        }
        /// <summary>
        /// Unlike SetSProfile, s_mode is chosen by the caller here.
        /// </summary>
        public bool ContiSetSprofile(ushort Crd, ushort s_mode, double s_para)
        {
            short result = LTDMC.dmc_conti_set_s_profile(_CardId, Crd, s_mode, s_para);
            OutputMethodCall("dmc_conti_set_s_profile", result, new object[] { _CardId, Crd, s_mode, s_para});
            return IsOk(result);

        }
        public bool ContiGetSprofile(ushort Crd, ushort s_mode, ref double s_para)
        {
            short result = LTDMC.dmc_conti_get_s_profile(_CardId, Crd, s_mode, ref s_para);
            OutputMethodCall("dmc_conti_get_s_profile", result, new object[] { _CardId, Crd, s_mode, s_para});
            return IsOk(result);

        }
        /// <summary>
        /// action plus int mask and state choose which outputs change on pause.
        /// </summary>
        public bool ContiSetPauseOutput(ushort Crd, ushort action, int mask, int state)
        {
            short result = LTDMC.dmc_conti_set_pause_output(_CardId, Crd, action, mask, state);
            OutputMethodCall("dmc_conti_set_pause_output", result, new object[] { _CardId, Crd, action, mask, state});
            return IsOk(result);
        }
        public bool ContiGetPauseOutput(ushort Crd, ref ushort action, ref int mask, ref int state)
        {
            short result = LTDMC.dmc_conti_get_pause_output(_CardId, Crd, ref action, ref mask, ref state);
            OutputMethodCall("dmc_conti_get_pause_output", result, new object[] { _CardId, Crd, action, mask, state });
            return IsOk(result);
        }
        /// <summary>
        /// Percent passes unchanged for the override. ContiChangeSpeedRatio calls a separate entry
        /// with the same shape.
        /// </summary>
        public bool ContiSetOverride(ushort Crd, double Percent)
        {
            short result = LTDMC.dmc_conti_set_override(_CardId, Crd, Percent);
            OutputMethodCall("dmc_conti_set_override", result, new object[] { _CardId, Crd, Percent});
            return IsOk(result);
        }
        public bool ContiChangeSpeedRatio(ushort Crd, double Percent)
        {
            short result = LTDMC.dmc_conti_change_speed_ratio(_CardId, Crd, Percent);
            OutputMethodCall("dmc_conti_change_speed_ratio", result, new object[] { _CardId, Crd, Percent });
            return IsOk(result);
        }
        /// <summary>
        /// Run state as the return value, copied out with true.
        /// </summary>
        public bool ContiGetRunState(ushort Crd,ref short value)
        {
            short result = LTDMC.dmc_conti_get_run_state(_CardId, Crd);
            value = result;
            return true;
        }
        /// <summary>
        /// Done state of the list as the return value.
        /// </summary>
        public bool ContiCheckDone(ushort Crd, ref short value)
        {
            short result = LTDMC.dmc_conti_check_done(_CardId, Crd);
            value = result;
            return true;
        }
        /// <summary>
        /// Adds a wait on input bitno reaching on_off, with TimeOut and the segment mark.
        /// </summary>
        public bool ContiWaitInput(ushort Crd, ushort bitno, ushort on_off, double TimeOut, int mark)
        {
            short result = LTDMC.dmc_conti_wait_input(_CardId, Crd, bitno, on_off, TimeOut, mark);
            OutputMethodCall("dmc_conti_wait_input", result, new object[] { _CardId, Crd, bitno, on_off, TimeOut, mark });
            return IsOk(result);
        }
        /// <summary>
        /// delay_mode selects how delay_value is read. ReverseTime is passed with it.
        /// </summary>
        public bool ContiDelayOutbitToStart(ushort Crd, ushort bitno, ushort on_off, double delay_value, 
            ushort delay_mode, double ReverseTime)
        {
            short result = LTDMC.dmc_conti_delay_outbit_to_start(_CardId, Crd, bitno, on_off,delay_value, delay_mode, ReverseTime);
            OutputMethodCall("dmc_conti_delay_outbit_to_start", result, new object[] { _CardId, Crd, bitno, on_off, delay_value, delay_mode, ReverseTime});
            return IsOk(result);
        }
        public bool ContiDelayOutbitToStop(ushort Crd, ushort bitno, ushort on_off, double delay_time, double ReverseTime)
        {
            short result = LTDMC.dmc_conti_delay_outbit_to_stop(_CardId, Crd, bitno, on_off, delay_time, ReverseTime);
            OutputMethodCall("dmc_conti_delay_outbit_to_stop", result, new object[] { _CardId, Crd, bitno, on_off, delay_time, ReverseTime});
            return IsOk(result);
        }


        /// <summary>
        /// Ahead form of the output event, with the same argument shape as the delay-to-start call.
        /// </summary>
        public bool ContiAheadOutbitToStop(ushort Crd, ushort bitno, ushort on_off, double ahead_value,
           ushort ahead_mode, double ReverseTime)
        {
            short result = LTDMC.dmc_conti_ahead_outbit_to_stop(_CardId, Crd, bitno, on_off, ahead_value, ahead_mode, ReverseTime);
            OutputMethodCall("dmc_conti_ahead_outbit_to_stop", result, new object[] { _CardId, Crd, bitno, on_off, ahead_value, ahead_mode, ReverseTime});
            return IsOk(result);
        }
        /// <summary>
        /// Output on compare cmp_no at absolute position abs_pos of map_axis, with pos_source
        /// choosing the position source.
        /// </summary>
        public bool ContiAccurateOutbitUnit(ushort Crd, ushort cmp_no, ushort on_off, ushort map_axis, double abs_pos, ushort pos_source, double ReverseTime)
        {
            short result = LTDMC.dmc_conti_accurate_outbit_unit(_CardId, Crd, cmp_no, on_off, map_axis, abs_pos, pos_source, ReverseTime);
            OutputMethodCall("dmc_conti_accurate_outbit_unit", result, new object[] { _CardId, Crd, cmp_no, on_off, map_axis, abs_pos, pos_source, ReverseTime});
            return IsOk(result);
        }
        /// <summary>
        /// Immediate output write inside the list, with a reverse time.
        /// </summary>
        public bool ContiWriteOutbit(ushort Crd, ushort bitno, ushort on_off, double ReverseTime)
        {
            short result = LTDMC.dmc_conti_write_outbit(_CardId, Crd, bitno, on_off, ReverseTime);
            OutputMethodCall("dmc_conti_write_outbit", result, new object[] { _CardId, Crd, bitno, on_off, ReverseTime});
            return IsOk(result);
        }
        /// <summary>
        /// Inserts a delay into the list, tagged with mark.
        /// </summary>
        public bool ContiDelay(ushort Crd, double delay_time, int mark)
        {
            short result = LTDMC.dmc_conti_delay(_CardId, Crd, delay_time, mark);
            OutputMethodCall("dmc_conti_delay", result, new object[] { _CardId, Crd, delay_time, mark });
            return IsOk(result);
        }
        /// <summary>
        /// Single-axis move inside the list. mode and mark are passed in addition to posi_mode.
        /// </summary>
        public bool ContiPmoveUnit(ushort Crd, ushort Axis, double dist, ushort posi_mode, ushort mode, int mark)
        {
            short result = LTDMC.dmc_conti_pmove_unit(_CardId, Crd, Axis, dist, posi_mode, mode, mark);
            OutputMethodCall("dmc_conti_pmove_unit", result, new object[] { _CardId, Crd, Axis, dist, posi_mode, mode, mark});
            return IsOk(result);
        }

        /// <summary>
        /// Line segment in units for the list, tagged with mark like the other Conti segment calls.
        /// </summary>
        public bool ContiLineUnit(ushort Crd, ushort AxisNum, ushort[] AxisList, double[] Target_Pos, ushort posi_mode, int mark)
        {
            short result = LTDMC.dmc_conti_line_unit(_CardId, Crd, AxisNum, AxisList, Target_Pos,posi_mode, mark);
            OutputMethodCall("dmc_conti_line_unit",result,new object[]{_CardId, Crd, AxisNum,AxisList,Target_Pos,posi_mode,mark});
            return IsOk(result);
        }
        /// <summary>
        /// Centre-arc segment for the list with the same arrays as ArcMoveCenterUnit plus mark.
        /// </summary>
        public bool ContiArcMoveCenterUnit(ushort Crd, ushort AxisNum, ushort[] AxisList,
           double[] Target_Pos, double[] Cen_Pos, ushort Arc_Dir, int Circle, ushort posi_mode, int mark)
        {
            short result = LTDMC.dmc_conti_arc_move_center_unit(_CardId, Crd, AxisNum, AxisList, Target_Pos,
              Cen_Pos, Arc_Dir, Circle, posi_mode, mark);
            OutputMethodCall("dmc_conti_arc_move_center_unit", result, new object[] {_CardId, Crd,AxisNum,AxisList,Target_Pos,Cen_Pos,
                Arc_Dir,Circle, posi_mode, mark});
            return IsOk(result);
        }
        /// <summary>
        /// Radius-arc segment for the list, the radius form of the above.
        /// </summary>
        public bool ContiArcMoveRadiusUnit(ushort Crd, ushort AxisNum, ushort[] AxisList,
            double[] Target_Pos, double Arc_Radius, ushort Arc_Dir, int Circle, ushort posi_mode, int mark)
        {
            short result = LTDMC.dmc_conti_arc_move_radius_unit(_CardId, Crd, AxisNum, AxisList,Target_Pos,
                Arc_Radius, Arc_Dir, Circle, posi_mode, mark);
            OutputMethodCall("dmc_conti_arc_move_radius_unit", result, new object[] {_CardId,Crd,AxisNum,AxisList,Target_Pos, Arc_Radius, 
                Arc_Dir, Circle, posi_mode,mark});
            return IsOk(result);
        }
        /// <summary>
        /// Three-point arc segment for the list.
        /// </summary>
        public bool ContiArcMove3pointsUnit(ushort Crd, ushort AxisNum, ushort[] AxisList,
            double[] Target_Pos, double[] Mid_Pos, int Circle, ushort posi_mode,int mark)
        {
            short result = LTDMC.dmc_conti_arc_move_3points_unit(_CardId, Crd, AxisNum, AxisList, Target_Pos,Mid_Pos, Circle, posi_mode, mark);
            OutputMethodCall("dmc_conti_arc_move_3points_unit", result, new object[] { _CardId, Crd, AxisNum, AxisList, Target_Pos, Mid_Pos, Circle, posi_mode, mark});
            return IsOk(result);
        }
        /// <summary>
        /// IoMask selects which pending I/O actions of the list are cleared.
        /// </summary>
        public bool ContiClearIoAction(ushort Crd, uint IoMask)
        {
            short result = LTDMC.dmc_conti_clear_io_action(_CardId, Crd, IoMask);
            OutputMethodCall("dmc_conti_clear_io_action", result, new object[] { _CardId, Crd, IoMask });
            return IsOk(result);
        }
        #endregion

        #region 停止原因获取
        /// <summary>
        /// 原因获取
        /// </summary>
        /// <param name="axis">轴号</param>
        /// <param name="StopReason">停止原因</param>
        /// <returns></returns>
        public bool GetStopReason(ushort axis, ref Int32 StopReason)
        {
            // The reason code comes back through the ref and is reported even on success.
            short result = LTDMC.dmc_get_stop_reason(_CardId, axis, ref StopReason);
            OutputMethodCall("dmc_get_stop_reason", result, new object[] { _CardId, axis, StopReason });
            return IsOk(result);
        }
        /// <summary>
        /// 清除某轴的停止原因
        /// </summary>
        /// <param name="axis"></param>
        /// <returns></returns>
        public bool ClearStopReason(ushort axis)
        {
            // Clears the recorded stop reason of the axis so that a later read reflects only new
            // stops.
            short result = LTDMC.dmc_clear_stop_reason(_CardId, axis);
            OutputMethodCall("dmc_clear_stop_reason", result, new object[] { _CardId, axis });
            return IsOk(result);
        }


        #endregion

        #region 渐开线插补
        /// <summary>
        /// mode is a raw code for the list's involute setting.
        /// </summary>
        public bool ContiSetInvoluteMode(ushort Crd, ushort mode)
        {
            short result = LTDMC.dmc_conti_set_involute_mode(_CardId, Crd, mode);
            OutputMethodCall("dmc_conti_set_involute_mode", result, new object[] { _CardId, Crd, mode });
            return IsOk(result);
        }
        public bool ContiGetInvoluteMode(ushort Crd, ref ushort mode)
        {
            short result = LTDMC.dmc_conti_get_involute_mode(_CardId, Crd, ref mode);
            OutputMethodCall("dmc_conti_get_involute_mode", result, new object[] { _CardId, Crd, mode });
            return IsOk(result);
        }
        #endregion

        #region 矩形插补运动
        /// <summary>
        /// 矩形插补运动
        /// </summary>
        /// <param name="Crd">坐标系</param>
        /// <param name="AxisNum">坐标系</param>
        /// <param name="AxisList">轴列表</param>
        /// <param name="TargetPos">目标位置数组</param>
        /// <param name="MaskPos">掩盖位置数组</param>
        /// <param name="Count">矩形运动轮数</param>
        /// <param name="rect_mode">矩形方向：（逆时针:方向=1；顺时针:方向=0）逆时针是从 MaskPos 指向 TargetPos 向量逆时针旋转 90 度，反之。</param>
        /// <param name="posi_mode"> 绝对相对模式 0＝绝对 1＝相对</param>
        /// <returns></returns>
        public bool ContiRectangleMoveUnit(ushort Crd, ushort AxisNum,ushort[] AxisList,
                                                            double[] TargetPos, double[] MaskPos, 
                                                            int Count, ushort rect_mode, ushort posi_mode,int mark)
        {
            // mark tags the rectangle segment in the continuous list. The other arguments follow
            // the documented order.
            short result = LTDMC.dmc_conti_rectangle_move_unit(_CardId, Crd,AxisNum,AxisList,
                TargetPos, MaskPos,Count,rect_mode,posi_mode,mark);
            OutputMethodCall("dmc_conti_rectangle_move_unit", result, new object[]{_CardId,Crd,AxisNum,AxisList,TargetPos, MaskPos,
                Count, rect_mode,posi_mode,mark});
            return IsOk(result);
        }

        /// <summary>
        /// Standalone rectangle move: the same arguments without mark.
        /// </summary>
        public bool RectangleMoveUnit(ushort Crd, ushort AxisNum, ushort[] AxisList,
                                                      double[] TargetPos, double[] MaskPos,
                                                      int Count, ushort rect_mode, ushort posi_mode)
        {
            short result = LTDMC.dmc_rectangle_move_unit(_CardId, Crd, AxisNum, AxisList,
                 TargetPos, MaskPos, Count, rect_mode, posi_mode);
            OutputMethodCall("dmc_rectangle_move_unit", result, new object[]{_CardId,Crd, AxisNum, AxisList, TargetPos,MaskPos,Count,
                rect_mode, posi_mode});
            return IsOk(result);
        }

        #endregion

        #region DA控制
        /// <summary>
        /// Card-wide DA enable as a raw code.
        /// </summary>
        public bool SetDaEnable(ushort enable)
        {
            short result = LTDMC.dmc_set_da_enable(_CardId,enable);
            OutputMethodCall("dmc_set_da_enable", result, new object[] {_CardId,enable });
            return IsOk(result);
        }
        public bool GetDaEnable(ref ushort enable)
        {
            short result = LTDMC.dmc_get_da_enable(_CardId, ref enable);
            OutputMethodCall("dmc_get_da_enable", result, new object[] { _CardId, enable });
            return IsOk(result);
        }
        /// <summary>
        /// Sets the DA output voltage of channel to Vout, passed unchanged.
        /// </summary>
        public bool SetDaOutput(ushort channel, double Vout)
        {
            short result = LTDMC.dmc_set_da_output(_CardId,channel,Vout);
            OutputMethodCall("dmc_set_da_output", result, new object[] { _CardId, channel, Vout });
            return IsOk(result);
        }
        /// <summary>
        /// DA value read back, reported only on failure.
        /// </summary>
        public bool GetDaOutput(ushort channel, ref double Vout)
        {
            short result = LTDMC.dmc_get_da_output(_CardId, channel, ref Vout);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_get_da_output", result, new object[] { _CardId, channel, Vout });
                return false;
            }
            return true;
        }


        /// <summary>
        /// enable becomes 1 or 0 and is queued into list crd with mark.
        /// </summary>
        public bool ContiSetDAEnable(ushort crd, ushort channel, bool enable, int mark)
        {
            ushort peable = (ushort)(enable ? 1 : 0);
            short result = LTDMC.dmc_conti_set_da_enable(_CardId,crd,channel,peable,mark);
            OutputMethodCall("dmc_conti_set_da_enable", result, new object[] {_CardId,crd,channel,peable,mark });
            return IsOk(result);
        }
        /// <summary>
        /// The axis is narrowed to ushort and enable becomes 1 or 0.
        /// </summary>
        public bool SetEncoderDAFollowEnable(int axis, bool enable)
        {
            ushort peable = (ushort)(enable ? 1 : 0);
            short result = LTDMC.dmc_set_encoder_da_follow_enable(_CardId,(ushort)axis,peable);
            OutputMethodCall("dmc_set_encoder_da_follow_enable", result, new object[] {_CardId,(ushort)axis,peable });
            return IsOk(result);
        }
        /// <summary>
        /// Nonzero reads as true. The conversion runs whatever the result.
        /// </summary>
        public bool GetEncoderDAFollowEnable(int axis, ref bool enable)
        {
            ushort peable = 0;
            short result = LTDMC.dmc_get_encoder_da_follow_enable(_CardId, (ushort)axis,ref  peable);
            OutputMethodCall("dmc_get_encoder_da_follow_enable", result, new object[] { _CardId, (ushort)axis, peable });
            enable = peable == 0 ?false : true;
            return IsOk(result);
        }
        /// <summary>
        /// Six doubles set how the DA output follows speed on the channel of list crd.
        /// </summary>
        public bool ContiSetDAFollowSpeed(ushort crd, ushort channel, double maxvel, double maxvalue, double acc_offset, double dec_offset, double acc_dist, double dec_dist)
        {
            short result = LTDMC.dmc_conti_set_da_follow_speed(_CardId,crd,channel,maxvel,maxvalue,acc_offset,dec_offset,acc_dist,dec_dist);
            OutputMethodCall("dmc_conti_set_da_follow_speed", result, new object[] { _CardId, crd, channel, maxvel, maxvalue, acc_offset, dec_offset, acc_dist, dec_dist });
            return IsOk(result);
        }
        public bool ContiGetDAFollowSpeed(ushort crd, ushort channel, ref double maxvel, ref double maxvalue, ref double acc_offset, ref double dec_offset, ref double acc_dist, ref double dec_dist)
        {
            short result = LTDMC.dmc_conti_get_da_follow_speed(_CardId, crd, channel, ref maxvel, ref maxvalue, ref acc_offset, ref dec_offset, ref acc_dist, ref dec_dist);
            OutputMethodCall("dmc_conti_get_da_follow_speed", result, new object[] { _CardId, crd, channel, maxvel, maxvalue, acc_offset, dec_offset, acc_dist, dec_dist });
            return IsOk(result);
        }
        /// <summary>
        /// AD input read, reported only on failure.
        /// </summary>
        public bool GetADInput(ushort channel, ref double vout)
        {
            short result = LTDMC.dmc_get_ad_input(this._CardId, channel,ref vout);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_get_ad_input", result, new object[] { this._CardId, channel,vout});
                return false;
            }
            return true;
        }
        #endregion

        #region 矢量S曲线与前瞻
        /// <summary>
        /// Vector S-profile for Crd with the mode fixed at 0, like SetSProfile.
        /// </summary>
        public bool SetVectorSProfile(   ushort Crd, double para)
        {
            ushort SprofileMode = 0;//常用为0
            short result = LTDMC.dmc_set_vector_s_profile(this._CardId,Crd,SprofileMode,para);
            OutputMethodCall("dmc_set_vector_s_profile",result,new object[]{this._CardId,Crd,SprofileMode,para});
            return IsOk(result);
        }
        /// <summary>
        /// Reads the mode 0 slot written by SetVectorSProfile.
        /// </summary>
        public bool GetVectorSProfile( ushort Crd, ref double para)
        {
            ushort SprofileMode = 0;//常用为0
            short result = LTDMC.dmc_get_vector_s_profile(this._CardId, Crd, SprofileMode, ref para);
            OutputMethodCall("dmc_get_vector_s_profile", result, new object[] { this._CardId, Crd, SprofileMode, para });
            return IsOk(result);
        }
        /// <summary>
        /// enable, an int segment count, a path error and an acceleration go to the lookahead
        /// setting.
        /// </summary>
        public bool ContiSetLookaheadMode(ushort Crd, ushort enable, int LookaheadSegments, double PathError,
            double LookaheadAcc)
        {
            short result = LTDMC.dmc_conti_set_lookahead_mode(_CardId, Crd, enable, LookaheadSegments, PathError, LookaheadAcc);
            OutputMethodCall("dmc_conti_set_lookahead_mode", result, new object[] { _CardId, Crd, enable, LookaheadSegments, PathError, LookaheadAcc});
            return IsOk(result);
        }
        public bool ContiGetLookaheadMode(ushort Crd, ref ushort enable, ref int LookaheadSegments, ref double PathError,
            ref double LookaheadAcc)
        {
            short result = LTDMC.dmc_conti_get_lookahead_mode(_CardId, Crd, ref enable, ref LookaheadSegments, ref PathError, ref LookaheadAcc);
            OutputMethodCall("dmc_conti_get_lookahead_mode", result, new object[] { _CardId, Crd, enable, LookaheadSegments, PathError, LookaheadAcc });
            return IsOk(result);
        }
        #endregion

        #region PWM设置
        /// <summary>
        /// Card-wide PWM enable as a raw code.
        /// </summary>
        public bool SetPwmEnable(ushort enable)
        {
            short result = LTDMC.dmc_set_pwm_enable(_CardId,enable);
            OutputMethodCall("dmc_set_pwm_enable", result, new object[] { _CardId, enable});
            return IsOk(result);
        }
        public bool GetPwmEnable(ref ushort enable)
        {
            short result = LTDMC.dmc_get_pwm_enable(_CardId, ref enable);
            OutputMethodCall("dmc_get_pwm_enable", result, new object[] { _CardId, enable});
            return IsOk(result);
        }

        /// <summary>
        /// fDuty and fFre are passed unchanged for pwm_no.
        /// </summary>
        public bool SetPwmOutput(ushort pwm_no, double fDuty, double fFre)
        {
            short result = LTDMC.dmc_set_pwm_output(_CardId,pwm_no,fDuty,fFre);
            OutputMethodCall("dmc_set_pwm_output", result, new object[] { _CardId, pwm_no, fDuty, fFre });
            return IsOk(result);
        }
        public bool GetPwmOutput(ushort pwm_no, ref double fDuty, ref double fFre)
        {
            short result = LTDMC.dmc_get_pwm_output(_CardId,pwm_no,ref fDuty,ref fFre);
            OutputMethodCall("dmc_get_pwm_output", result, new object[] { _CardId, pwm_no, fDuty, fFre});
            return IsOk(result);
        }
        /// <summary>
        /// Separate on and off duty values for PwmNo.
        /// </summary>
        public bool SetPwmOnoffDuty( ushort PwmNo, double fOnDuty, double fOffDuty)
        {
            short result = LTDMC.dmc_set_pwm_onoff_duty(_CardId, PwmNo, fOnDuty, fOffDuty);
            OutputMethodCall("dmc_set_pwm_onoff_duty", result, new object[] { _CardId, PwmNo, fOnDuty, fOffDuty});
            return IsOk(result);
        }
        public bool GetPwmOnoffDuty(ushort PwmNo, ref double fOnDuty, ref double fOffDuty)
        {
            short result = LTDMC.dmc_get_pwm_onoff_duty(_CardId, PwmNo, ref fOnDuty, ref fOffDuty);
            OutputMethodCall("dmc_get_pwm_onoff_duty", result, new object[] { _CardId, PwmNo, fOnDuty, fOffDuty });
            return IsOk(result);
        }

        /// <summary>
        /// Queues a PWM output change into list Crd.
        /// </summary>
        public bool ContiSetPwmOutput(ushort Crd, ushort pwm_no, double fDuty, double fFre)
        {
            short result = LTDMC.dmc_conti_set_pwm_output(_CardId, Crd, pwm_no, fDuty, fFre);
            OutputMethodCall("dmc_conti_set_pwm_output", result, new object[] { _CardId, Crd, pwm_no, fDuty, fFre});
            return IsOk(result);
        }
        /// <summary>
        /// mode selects how the output follows speed, given MaxVel, MaxValue and OutValue.
        /// </summary>
        public bool ContiSetPwmFollowSpeed( ushort Crd, ushort pwm_no, ushort mode, double MaxVel,
            double MaxValue, double OutValue)
        {
            short result = LTDMC.dmc_conti_set_pwm_follow_speed(_CardId, Crd, pwm_no, mode, MaxVel, MaxValue, OutValue);
            OutputMethodCall("dmc_conti_set_pwm_follow_speed",result,new object[]{_CardId,Crd,pwm_no,mode,MaxVel,MaxValue,OutValue});
            return IsOk(result);
        }
         public bool ContiGetPwmFollowSpeed( ushort Crd, ushort pwm_no, ref ushort mode, ref double MaxVel, ref double MaxValue, ref double OutValue)
        {
			short result = LTDMC.dmc_conti_get_pwm_follow_speed(_CardId, Crd, pwm_no, ref mode, ref MaxVel, ref MaxValue, ref OutValue);
             OutputMethodCall("dmc_conti_get_pwm_follow_speed", result, new object[] { _CardId, Crd, pwm_no, mode, MaxVel, MaxValue, OutValue });
             return IsOk(result);
		}
		 /// <summary>
		 /// PWM counterpart of ContiDelayOutbitToStart, with the same shape.
		 /// </summary>
		 public bool ContiDelayPwmToStart(ushort Crd, ushort pwmno, ushort on_off, double delay_value, 
             ushort delay_mode, double ReverseTime)
        {
            short result = LTDMC.dmc_conti_delay_pwm_to_start(_CardId, Crd, pwmno, on_off, delay_value, delay_mode, ReverseTime);
            OutputMethodCall("dmc_conti_delay_pwm_to_start", result, new object[] { _CardId, Crd, pwmno, on_off, delay_value, delay_mode, ReverseTime});
            return IsOk(result);
        }
		 /// <summary>
		 /// PWM counterpart of ContiAheadOutbitToStop.
		 /// </summary>
		 public bool ContiAheadPwmToStop( ushort Crd, ushort pwmno, ushort on_off, double ahead_value, ushort ahead_mode,
             double ReverseTime)
        {
            short result = LTDMC.dmc_conti_ahead_pwm_to_stop(_CardId, Crd, pwmno, on_off, ahead_value, ahead_mode, ReverseTime);
            OutputMethodCall("dmc_conti_ahead_pwm_to_stop", result, new object[] { _CardId, Crd, pwmno, on_off, ahead_value, ahead_mode, ReverseTime});
            return IsOk(result);
        }
		 public bool ContiWritePwm(ushort Crd, ushort pwmno, ushort on_off, double ReverseTime)
        {
            short result = LTDMC.dmc_conti_write_pwm(_CardId, Crd, pwmno, on_off, ReverseTime);
            OutputMethodCall("dmc_conti_write_pwm", result, new object[] { _CardId, Crd, pwmno, on_off, ReverseTime});
            return IsOk(result);
        }
		 /// <summary>
		 /// Enable, maximum centripetal acceleration and maximum arc error for Crd.
		 /// </summary>
		 public bool SetArcLimit( ushort Crd, ushort Enable, double MaxCenAcc, double MaxArcError)
        {
            short result = LTDMC.dmc_set_arc_limit(_CardId, Crd, Enable, MaxCenAcc, MaxArcError);
            OutputMethodCall("dmc_set_arc_limit", result, new object[] { _CardId, Crd, Enable, MaxCenAcc, MaxArcError});
            return IsOk(result);
        }
		 public bool GetArcLimit( ushort Crd, ref ushort Enable, ref double MaxCenAcc, ref double MaxArcError)
        {
            short result = LTDMC.dmc_get_arc_limit(_CardId, Crd, ref Enable, ref MaxCenAcc, ref MaxArcError);
            OutputMethodCall("dmc_get_arc_limit", result, new object[] { _CardId, Crd, Enable, MaxCenAcc, MaxArcError});
            return IsOk(result);
        }
        #endregion 

        #region 轨迹采集调试模式
        /// <summary>
        /// Each int axis is narrowed to ushort into a new array. The array length becomes the axis
        /// count, so an empty input starts a trace with count 0.
        /// </summary>
        public bool TraceStart(int[] axises)
        {
            ushort[] axisset = new ushort[axises.Length];
            for (int i = 0; i < axises.Length; i++)
                axisset[i] =(ushort) axises[i];
            short result = LTDMC.dmc_trace_start(_CardId,(ushort)axisset.Length,axisset);
            OutputMethodCall("dmc_trace_start", result, new object[] { _CardId,axisset.Length,axisset});
            return IsOk(result);
        }
        /// <summary>
        /// Stops the trace begun by TraceStart for this card.
        /// </summary>
        public bool TraceStop()
        {
            short result = LTDMC.dmc_trace_stop(_CardId);
            OutputMethodCall("dmc_trace_stop", result, new object[] { _CardId});
            return IsOk(result);
        }
        #endregion
       #region 8801文件下载
        /// <summary>
        /// 大文件下载到控制器(SD卡或flash)
        /// </summary>
        /// <param name="filename">文件名</param>
        /// <param name="remotefilename">保存文件名,如无此参数为默认值</param>
        /// <param name="filetype">文件类型(改为200,一样的)</param>
        /// <returns></returns>
        public bool Downloadfile(string filename, string remotefilename, ushort filetype)
        {
            // The remote name becomes UTF-8 bytes. A null name becomes a zero-length array, and
            // the local filename string is passed as a string.
            byte[] filebytes =Encoding.UTF8.GetBytes(filename);
            byte[] remotebytes = new byte[0];
            if (remotefilename != null)
            {
                remotebytes = Encoding.UTF8.GetBytes(remotefilename);
            }
            var result = LTDMC.dmc_download_file(this._CardId, filename, remotebytes, filetype);
            OutputMethodCall("dmc_download_file", result, new object[] { this._CardId, filename, remotefilename, filetype });
            return IsOk(result);
        }
        /// <summary>
        /// 小文件下载到控制器(flash)
        /// </summary>
        /// <param name="buffer">缓冲区</param>
        /// <param name="remotefilename">保存文件名,如无此参数为默认值</param>
        /// <param name="filetype">文件类型(改为200,一样的)</param>
        /// <returns></returns>
        public bool DownloadMemFile(byte[] buffer,  string remotefilename, ushort filetype)
        {
            // A null remote name becomes an empty byte array. buffer.Length is read directly, so a
            // null buffer throws NullReferenceException before the call.
            byte[] remotebytes = new byte[0];
            if (remotefilename != null)
            {
                remotebytes = Encoding.UTF8.GetBytes(remotefilename);
            }
            Int16 result = LTDMC.dmc_download_memfile(_CardId, buffer, (uint)buffer.Length, remotebytes,  filetype);
            // For filetype 202 the report is held back here and given only if the call fails,
            // below. Every other type is reported on every call.
            if (filetype != 202)
            {
                OutputMethodCall("dmc_download_memfile", result, new object[] { _CardId, buffer, buffer.Length, remotefilename, filetype });
            }
            if (IsOk(result))
            {
                return true;
            }
            // Completes the 202 rule: reached only after a failure, so for that type a success
            // leaves no report.
            if (filetype == 202)
            {
                OutputMethodCall("dmc_download_memfile", result, new object[] { _CardId, buffer, buffer.Length, remotefilename, filetype });
            }
            return false;
        }
        /// <summary>
        /// 上传文件到sd卡或flash
        /// </summary>
        /// <param name="filename"></param>
        /// <param name="remotefilename"></param>
        /// <param name="filetype"></param>
        /// <returns></returns>
        public bool UploadFile(string filename, string remotefilename, ushort filetype)
        {
            byte[] filebytes = Encoding.UTF8.GetBytes(filename);
            byte[] remotebytes = new byte[0];
            if (remotefilename != null)
            {
                remotebytes = Encoding.UTF8.GetBytes(remotefilename);
            }
            var result = LTDMC.dmc_upload_file(_CardId,filename,remotebytes,filetype);
            OutputMethodCall("dmc_upload_file", result, new object[] { this._CardId, filename, remotefilename, filetype });
            return IsOk(result);
        }
        /// <summary>
        /// 小文件上传到控制器(目前适用于flash)(上传小文件到上位机内存)
        /// </summary>
        /// <param name="buffer"></param>
        /// <param name="remotefilename"></param>
        /// <param name="filetype"></param>
        /// <returns></returns>
        public bool UploadMemFile(ref byte[] buffer, string remotefilename, ushort filetype)
        {
            // Uploads into a fixed 10485760-byte (10 MiB) scratch buffer, then keeps only the
            // pbuflen bytes the library says it wrote.
            byte[] remotebytes = new byte[0];
            if (remotefilename != null)
            {
                remotebytes = Encoding.UTF8.GetBytes(remotefilename);
            }
            uint pbuflen = 0;
            byte[] bufftemp = new byte[10485760];
            Int16 result = LTDMC.dmc_upload_memfile(this._CardId, bufftemp, (uint)bufftemp.Length, remotebytes,ref pbuflen,  filetype);
            // Filetype 202 follows the same report-only-on-failure rule as DownloadMemFile.
            if (filetype != 202)
            {
                OutputMethodCall("dmc_upload_memfile", result, new object[] { this._CardId, bufftemp, (uint)bufftemp.Length, remotebytes, pbuflen, filetype });
            }
            if (IsOk(result))
            {
                // The caller's buffer is replaced only on success. Example: pbuflen 300 yields a
                // new 300-byte array holding the first 300 scratch bytes.
                buffer = new byte[pbuflen];
                Array.Copy(bufftemp, buffer, pbuflen);
                return true;
            }
            if (filetype == 202)
            {
                OutputMethodCall("dmc_upload_memfile", result, new object[] { this._CardId, bufftemp, (uint)bufftemp.Length, remotebytes, pbuflen, filetype });
            }
            return false;
        }
        public bool GetProgress(ref double progress)
        {
            // The library writes a float. It is widened to double, and progress is assigned only
            // on success.
            float getpro= 0;
            var result = LTDMC.dmc_get_progress(this._CardId, ref getpro);
            if (IsOk(result))
            {
                progress = getpro;
                return true;
            }
            OutputMethodCall("dmc_get_progress", result, new object[] { this._CardId, getpro });
            return false;
        }
        #endregion 

       #region nmc_mtion
        /// <summary>
        /// 获取总轴数(只能获取总轴软的数量，不管轴是否在线)
        /// </summary>
        /// <param name="num"></param>
        /// <returns></returns>
        public bool NMCGetTotalAxisNum(ref int num)
        {
            // num is assigned from axisnum before the result is checked, so it changes even on
            // failure.
            uint axisnum = 0;
            var result = LTDMC.nmc_get_total_axes(_CardId, ref axisnum);
            num = (int)axisnum;
            OutputMethodCall("nmc_get_total_axes", result, new object[] { this._CardId, axisnum});
            return IsOk(result);
        }
        /// <summary>
        /// 获取总IO数
        /// </summary>
        /// <param name="innum"></param>
        /// <param name="outnum"></param>
        /// <returns></returns>
        public bool NMCGetTotalIONum(ref int innum, ref int outnum)
        {
            // innum and outnum are widened and assigned whatever the result, then reported.
            ushort numin=0;
            ushort numout=0;
            var result=LTDMC.nmc_get_total_ionum(_CardId, ref numin,ref numout);
            innum = numin;
            outnum = numout;
            OutputMethodCall("nmc_get_total_ionum", result, new object[] { this._CardId, numin,numout });
            return IsOk(result);
        }
        /// <summary>
        /// 获取总ADC数
        /// </summary>
        /// <param name="innum"></param>
        /// <param name="outnum"></param>
        /// <returns></returns>
        public bool NMCGetTotalADCNum(ref int innum, ref int outnum)
        {
            // Same pattern for the ADC counts: assigned first, result judged last.
            ushort numin = 0;
            ushort numout = 0;
            var result = LTDMC.nmc_get_total_adcnum(_CardId, ref numin, ref numout);
            OutputMethodCall("nmc_get_total_adcnum", result, new object[] { this._CardId,  numin, numout });
            innum = numin;
            outnum = numout;
            return IsOk(result);
        }
        /// <summary>
        /// 获取某端口的错误码
        /// </summary>
        /// <param name="port"></param>
        /// <param name="errcode"></param>
        /// <returns></returns>
        public bool NMCGetErrorCode(int port, ref int errcode)
        {
            // errcode is assigned before the check. The report happens only on failure.
            ushort errcodep = 0;
            var result = LTDMC.nmc_get_errcode(_CardId,(ushort)port,ref errcodep);
            errcode = errcodep;
            if (!IsOk(result))
            {
                OutputMethodCall("nmc_get_errcode", result, new object[] { this._CardId,port,errcodep });
                return false;
            }
            return true;
        }
        /// <summary>
        /// 清除错误码
        /// </summary>
        /// <param name="port"></param>
        /// <returns></returns>
        public bool NMCClearErrorCode(int port)
        {
            // Clears the error code of the given port, narrowed to ushort.
            var result = LTDMC.nmc_clear_errcode(_CardId,(ushort)port);
            OutputMethodCall("nmc_clear_errcode", result, new object[] { this._CardId, port });
            if (IsOk(result))
            {
                return true;
            }
            return false;
        }
        public bool NMCSetControllerWorkMode(ushort mode)
        {
            var result = LTDMC.nmc_set_controller_workmode(this._CardId, mode);
            OutputMethodCall("nmc_set_controller_workmode", result, new object[] {this._CardId,mode });
            return IsOk(result);
        }
        public bool NMCGetControllerWorkMode(ref ushort  mode)
        {
            var result=LTDMC.nmc_get_controller_workmode(this._CardId, ref mode);
            OutputMethodCall("nmc_get_controller_workmode", result, new object[] { this._CardId, mode });
            return IsOk(result);
        }
        /// <summary>
        /// 设置周期时间:控制器内部计算周期 微秒
        /// </summary>
        /// <param name="us"></param>
        /// <returns></returns>
        public bool NMCSetCycleTime(int us)
        {
            // The second library argument is fixed at 1, so this overload always addresses that
            // port. The int overload with a port argument lets the caller choose.
            var result=LTDMC.nmc_set_cycletime(this._CardId,1,us);
            OutputMethodCall("nmc_set_cycletime", result, new object[] { this._CardId, 1, us });
            return IsOk(result);
        }
        public bool NMCGetCycleTime(ref int us)
        {
            // Reads the cycle time of port 1. This is distinguished from the (int, ref uint)
            // overload by argument count.
            var result = LTDMC.nmc_get_cycletime(this._CardId, 1, ref us);
            OutputMethodCall("nmc_get_cycletime", result, new object[] { this._CardId, 1, us });
            return IsOk(result);
        }
        /// <summary>
        /// 设置从站的OD对象
        /// </summary>
        /// <param name="port">总线端口</param>
        /// <param name="nodeid">节点地址</param>
        /// <param name="index">对象索引号</param>
        /// <param name="subindex">对象子索引号</param>
        /// <param name="datasize">对象数据大小</param>
        /// <param name="value">值</param>
        /// <returns></returns>
        public bool NMCSetSlaveOD(int port, int nodeid, int index, int subindex, int datasize, int value)
        {
            // port, nodeid, index, subindex and datasize are all narrowed to ushort; an index
            // above 65535 wraps. value passes as a full int.
            var result=LTDMC.nmc_set_node_od(this._CardId, (ushort)port,(ushort)nodeid,(ushort)index,(ushort)subindex,(ushort)datasize,value);
            OutputMethodCall("nmc_set_node_od", result, new object[] { this._CardId, (ushort)port, (ushort)nodeid, (ushort)index, (ushort)subindex, (ushort)datasize ,value});
            if (IsOk(result))
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// 读取从站的OD对象
        /// </summary>
        /// <param name="port"></param>
        /// <param name="nodeid"></param>
        /// <param name="index"></param>
        /// <param name="subindex"></param>
        /// <param name="datasize"></param>
        /// <returns></returns>
        public bool NMCGetSlaveOD(int port, int nodeid, int index, int subindex, int datasize,ref int value)
        {
            // The same narrowing applies to the read, and value comes back through the ref.
            var result=LTDMC.nmc_get_node_od(this._CardId, (ushort)port,(ushort)nodeid,(ushort)index,(ushort)subindex,(ushort)datasize,ref value);
            OutputMethodCall("nmc_get_node_od", result, new object[] { this._CardId, (ushort)port, (ushort)nodeid, (ushort)index, (ushort)subindex, (ushort)datasize, value });
            if (IsOk(result))
            {
                return true;
            }
            return false;
        }
        public bool NMCClearAlarm(int port,int nodeid)
        {
            // Clears the alarm on the slave at port and nodeid.
            var result = LTDMC.nmc_set_alarm_clear(this._CardId, (ushort)port, (ushort)nodeid);
            OutputMethodCall("nmc_set_alarm_clear", result, new object[] { this._CardId, (ushort)port, (ushort)nodeid });
            if (IsOk(result))
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// 写控制器内部输出IO
        /// </summary>
        /// <param name="nodeid"></param>
        /// <param name="io"></param>
        /// <param name="status"></param>
        /// <returns></returns>
        public bool NMCWriteIOOut(int nodeid,int io,bool status)
        {
            // The bool overload writes one bit as 1 or 0. The int overload below writes a whole
            // port, and the type of status decides which runs.
            var result=LTDMC.nmc_write_outbit(_CardId,(ushort)nodeid,(ushort)io,(ushort)(status ?1:0));
            OutputMethodCall("nmc_write_outbit", result, new object[] { _CardId,(ushort)nodeid,(ushort)io ,(ushort)(status ?1:0)});
            return IsOk(result);
        }
        /// <summary>
        /// 读控制器内部io输出
        /// </summary>
        /// <param name="nodeid"></param>
        /// <param name="io"></param>
        /// <param name="status"></param>
        /// <returns></returns>
        public bool NMCReadIOOut(int nodeid, int io, ref bool status)
        {
            // status is written only on success, with nonzero read as true. A failed read leaves
            // the caller's value.
            ushort value=0;
            var result=LTDMC.nmc_read_outbit(_CardId, (ushort)nodeid, (ushort)io,ref value);
            if (!IsOk(result))
            {
                OutputMethodCall("nmc_read_outbit", result, new object[] { _CardId, (ushort)nodeid, (ushort)io,  value });
                return false;
            }
            status = (value == 0 ? false : true);
            return true;
        }
        /// <summary>
        /// 读控制器内部IO输入
        /// </summary>
        /// <param name="nodeid"></param>
        /// <param name="io"></param>
        /// <param name="status"></param>
        /// <returns></returns>
        public bool NMCReadIOIn(int nodeid,int io,ref bool status)
        {
            // Input form of the bit read, with the same success-only assignment.
            ushort value = 0;
            var result = LTDMC.nmc_read_inbit(_CardId,(ushort)nodeid,(ushort)io,ref value);
            if (!IsOk(result))
            {
                OutputMethodCall("nmc_read_inbit", result, new object[] { _CardId, (ushort)nodeid, (ushort)io, value });
                return false;
            }
            status = (value == 0 ? false : true);
            return true;
        }
        /// <summary>
        /// 写外部输出
        /// </summary>
        /// <param name="nodeid"></param>
        /// <param name="port"></param>
        /// <param name="status"></param>
        /// <returns></returns>
        public bool NMCWriteIOOut(int nodeid,int port,int status)
        {
            // Writes the int status as a whole port value through nmc_write_outport.
            var result = LTDMC.nmc_write_outport(_CardId,(ushort)nodeid,(ushort)port,status);
            OutputMethodCall("nmc_write_outport", result, new object[] {_CardId,(ushort)nodeid,(ushort)port,status });
            return IsOk(result);
        }
        /// <summary>
        /// 这个实际是读外部输出而不是读输出寄存器
        /// </summary>
        /// <param name="nodeid"></param>
        /// <param name="port"></param>
        /// <param name="status"></param>
        public bool NMCReadIOOut(int nodeid, int port, ref int status)
        {
            // status comes back through the ref, with a report only on failure.
            var result = LTDMC.nmc_read_outport(_CardId, (ushort)nodeid, (ushort)port, ref status);
            if (!IsOk(result))
            {
                OutputMethodCall("nmc_read_outport", result, new object[] { _CardId, (ushort)nodeid, (ushort)port,  status });
                return false;
            }
            return true;
        }
        /// <summary>
        /// 读外部输入状态
        /// </summary>
        /// <param name="nodeid"></param>
        /// <param name="port"></param>
        /// <param name="status"></param>
        /// <returns></returns>
        public bool NMCReadIOIn(int nodeid, int port, ref int status)
        {
            // Port input read, with a report only on failure.
            var result = LTDMC.nmc_read_inport(_CardId, (ushort)nodeid, (ushort)port, ref status);
            if (!IsOk(result))
            {
                OutputMethodCall("nmc_read_inport", result, new object[] { _CardId, (ushort)nodeid, (ushort)port,  status });
                return false;
            }
            return true;
        }
    
        /// <summary>
        /// 获取指定轴当前的状态机状态
        /// </summary>
        /// <param name="axis"></param>
        /// <param name="state"></param>
        /// <returns></returns>
        public bool NMCGetAxisStateMachine(int axis,ref ushort state)
        {
            // State-machine value through the ref, reported only on failure.
            var result = LTDMC.nmc_get_axis_state_machine(this._CardId, (ushort)axis, ref state);
            if (!IsOk(result))
            {
                OutputMethodCall("nmc_get_axis_state_machine", result, new object[] { this._CardId, (ushort)axis,  state });
                return false;
            }
            return true;
        }
        /// <summary>
        /// 获取指定轴驱动器状态字
        /// </summary>
        /// <param name="axis">轴号</param>
        /// <param name="word">状态字</param>
        /// <returns></returns>
        public bool NMCGetAxisStatusWord(int axis, ref int word)
        {
            // The status word is reported on every call, unlike most polling reads here.
            var result=LTDMC.nmc_get_axis_statusword(this._CardId, (ushort)axis,ref word);
            OutputMethodCall("nmc_get_axis_statusword", result, new object[] { this._CardId, (ushort)axis,  word});
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        public bool NMCGetAxisSettingControlMode(int axis,ref int mode)
        {
            // Reports and returns the configured control mode of the axis through the ref.
            var result=LTDMC.nmc_get_axis_setting_contrlmode(this._CardId, (ushort)axis, ref mode);
            OutputMethodCall("nmc_get_axis_setting_contrlmode", result, new object[] { this._CardId, (ushort)axis, mode });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        public bool NMCGetAxisControlWord(int axis, ref int word)
        {
            // Control word read, reported on every call.
            var result = LTDMC.nmc_get_axis_contrlword(this._CardId, (ushort)axis, ref word);
            OutputMethodCall("nmc_get_axis_contrlword", result, new object[] { this._CardId, (ushort)axis, word });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        public bool NMCGetAxisType(int axis,ref ushort type)
        {
            // Axis type through the ref, with a report only on failure.
            var result=LTDMC.nmc_get_axis_type(this._CardId, (ushort)axis, ref type);
            if (!IsOk(result))
            {
                OutputMethodCall("nmc_get_axis_type", result, new object[] { this._CardId, (ushort)axis, type});
                return false;
            }
            return true;
        }
        /// <summary>
        /// 获取时间统计
        /// </summary>
        /// <param name="Average_time"></param>
        /// <param name="Max_time"></param>
        /// <param name="Cycles"></param>
        /// <returns></returns>
        public bool NMCGetConsumeTime(ref uint Average_time, ref uint Max_time, ref ulong Cycles)
        {
            // Port argument fixed at 1. All three statistics come back through the refs, with a
            // report only on failure.
            var result = LTDMC.nmc_get_consume_time_fieldbus(_CardId, 1, ref Average_time, ref Max_time, ref Cycles);
           
            if (!IsOk(result))
            {
               OutputMethodCall("nmcs_get_consume_time_fieldbus", result, new object[] {this._CardId,(ushort)1,Average_time,Max_time,Cycles}); 
                return false;
            }
            return true;
        }
        /// <summary>
        /// 清除时间统计
        /// </summary>
        /// <returns></returns>
        public bool NMCClearConsumeTime()
        {
            // Clears the timing statistics of port 1, matching NMCGetConsumeTime.
            var result = LTDMC.nmc_clear_consume_time_fieldbus(_CardId,1);
            OutputMethodCall("nmc_clear_consume_time_fieldbus", result, new object[] { this._CardId, (ushort)1 });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// 使能或者失能驱动器
        /// </summary>
        /// <param name="axis"></param>
        /// <param name="enable"></param>
        /// <returns></returns>
        public bool NMCSetAxisEnable(int axis,bool enable)
        {
            // The bool chooses between two library entries, enable or disable. Only the chosen one
            // is called and reported.
            short result=0;
            if (enable)
            {
                result = LTDMC.nmc_set_axis_enable(_CardId, (ushort)axis);
                OutputMethodCall("nmc_set_axis_enable", result, new object[] { _CardId, axis });
            }
            else
            {
                result = LTDMC.nmc_set_axis_disable(_CardId,(ushort)axis);
                OutputMethodCall("nmc_set_axis_disable", result, new object[] { _CardId, axis });
            }
            return IsOk(result);

        }
        /// <summary>
        /// 获取轴地址
        /// </summary>
        /// <param name="axis"></param>
        /// <param name="slaveaddr"></param>
        /// <param name="subaddr"></param>
        /// <returns></returns>
        public bool NMCGetAxisNodeAddress(int axis, ref int slaveaddr, ref int subaddr)
        {
            // slaveaddr and subaddr are assigned only on success, widened from ushort.
            ushort ref_slaveaddr = 0;
            ushort ref_subaddr = 0;
            var result = LTDMC.nmc_get_axis_node_address(_CardId,(ushort) axis, ref ref_slaveaddr,ref ref_subaddr);
            OutputMethodCall("nmc_get_axis_node_address", result, new object[] { _CardId, (ushort)axis,ref_slaveaddr,ref_subaddr});
            if (!IsOk(result))
            {
                return false;
            }
            slaveaddr = ref_slaveaddr;
            subaddr = ref_subaddr;
            return true;
        }
        public bool NMCGetTotalSlaves(int port,ref int totalslaves)
        {
            // totalslaves is assigned only on success.
            ushort sss = 0;
            var result = LTDMC.nmc_get_total_slaves(_CardId,(ushort)port,ref sss);
            OutputMethodCall("nmc_get_total_slaves", result, new object[] { _CardId, (ushort)port, sss });
            if (!IsOk(result))
            {
                return false;
            }
            totalslaves = sss;
            return true;
        }

        /// <summary>
        /// 设置回零运动参数
        /// </summary>
        /// <param name="axis">轴号</param>
        /// <param name="home_mode">回零模式选择，取值范围0-?，0表示为正方向回零,1表示为反方向回零</param>
        /// <param name="low_vel">回零原点低速</param>
        /// <param name="high_vel">回零原点高速</param>
        /// <param name="tacc">回零加速时间</param>
        /// <param name="tdec">回零减速时间</param>
        /// <param name="offsetpos">回零完成后的便宜位置</param>
        /// <returns></returns>
        public bool NMCSetHomeProfile(ushort axis, ushort home_mode, double low_vel, double high_vel,
            double tacc, double tdec, double offsetpos)
        {
            // The seven arguments go in the order axis, mode, low velocity, high velocity, accel,
            // decel, offset.
            var result=LTDMC.nmc_set_home_profile(_CardId,axis, home_mode, low_vel, high_vel, tacc, tdec, offsetpos);
            OutputMethodCall("nmc_set_home_profile", result, new object[] { _CardId,axis, home_mode, low_vel, high_vel, tacc, tdec,offsetpos});
            return IsOk(result);
        }

        /// <summary>
        /// 获取回零运动参数
        /// </summary>
        /// <param name="axis">轴号</param>
        /// <param name="home_mode">回零模式选择，取值范围0-?</param>
        /// <param name="low_vel">回零原点低速</param>
        /// <param name="high_vel">回零原点高速</param>
        /// <param name="tacc">回零加速时间</param>
        /// <param name="tdec">回零减速时间</param>
        /// <param name="offsetpos">回零完成后的便宜位置</param>
        /// <returns></returns>
        public bool NMCGetHomeProfile(ushort axis, ref ushort home_mode, ref double low_vel, ref double high_vel,
            ref  double tacc, ref double tdec , ref double offsetpos)
        {
            // Reads the same seven values back through refs.
            var result=LTDMC.nmc_get_home_profile(_CardId,axis, ref home_mode, ref low_vel, ref high_vel, 
                ref tacc, ref tdec, ref offsetpos);
            OutputMethodCall("nmc_get_home_profile", result, new object[]{_CardId, axis,  home_mode, low_vel, high_vel, 
                tacc, tdec, offsetpos});
            return IsOk(result);
        }
        /// <summary>
        /// 执行回零运动
        /// </summary>
        /// <param name="axis">轴号</param>
        /// <returns></returns>
        public bool NMCHomeMove(int axis)
        {
            // Starts homing with the profile set by NMCSetHomeProfile.
            var result=LTDMC.nmc_home_move(_CardId,(ushort)axis);
            OutputMethodCall("nmc_home_move", result, new object[] { _CardId, (ushort)axis });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        #endregion

        #region 安全光栅卡

        /// <summary>
        /// 设置安全光栅卡参数
        /// </summary>
        /// <param name="axis">轴号</param>
        /// <param name="enable">安全光栅信息有效性，0：无效 1：有效</param>
        /// <param name="pos">安全位置，轴无论在任何位置，都需要经过这一位置执行回零运动</param>
        /// <returns></returns>
        public bool SetSafeParam(ushort axis, ushort enable, int pos)
        {
            // Unlike most setters, this reports only on failure.
            short result = LTDMC.dmc_set_safety_param(_CardId,axis,enable,pos);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_set_safety_param", result, new Object[] { _CardId,axis, enable, pos });
                return false;
            }
            return true;
        }

        /// <summary>
        /// 获取安全光栅卡参数
        /// </summary>
        /// <param name="axis">轴号</param>
        /// <param name="enable">安全光栅信息有效性，0：无效 1：有效</param>
        /// <param name="pos">安全位置</param>
        /// <returns></returns>
        public bool GetSafeParam(ushort axis, ref ushort enable, ref int pos)
        {
            // Values come back through refs, with a report only on failure.
            short result = LTDMC.dmc_get_safety_param(_CardId, axis, ref enable, ref pos);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_get_safety_param", result, new Object[] { _CardId, axis, enable, pos });
                return false;
            }
            return true;
        }
        #endregion

        #region ETHERCAT 验证功能
        public bool StartScanEtherCAT(int addr)
        {
            // addr is narrowed to ushort. The report shows the original int.
            var result = LTDMC.nmc_start_scan_ethercat(_CardId, (ushort)addr);
            OutputMethodCall("nmc_start_scan_ethercat", result, new object[] {_CardId,addr });
            return IsOk(result);
        }
        public bool StopScanEtherCAT(int addr)
        {
            // Stops the scan started with the same addr.
            var result = LTDMC.nmc_stop_scan_ethercat(_CardId, (ushort)addr);
            OutputMethodCall("nmc_stop_scan_ethercat", result, new object[] { _CardId, addr });
            return IsOk(result);
        }
        #endregion

        #region 控制器时间检测
        public bool GetPerlineTime(int type, ref uint Averagetime, ref uint Maxtime, ref ulong Cycles)
        {
            // Locals collect the three statistics, and the refs are set only on success. type is
            // narrowed to ushort.
            uint timepAverage=0;
            uint timepMax = 0;
            ulong cyclesP = 0;
            var result = LTDMC.dmc_get_perline_time(_CardId, (ushort)type, ref timepAverage, ref timepMax, ref cyclesP);
            if (!IsOk(result))
            {
                OutputMethodCall("dmc_get_perline_time", result, new object[] { _CardId, type, timepAverage, timepMax, cyclesP });
                return false;
            }
            Averagetime = timepAverage;
            Maxtime = timepMax;
            Cycles = cyclesP;
            return true;
        }
        #endregion

        #region 新增指令-20181105
        /// <summary>
        /// 设置轴的运行模式(位置模式、原点回归模式、JOG 模式)
        /// </summary>
        /// <param name="axis">轴号</param>
        /// <param name="mode">轴的运行模式
        /// 允许输入的值： 100：位置模式
        /// 101：原点回归模式(新协议下回零模式)
        /// 102：JOG 运行速度模式
        /// </param>
        /// <returns></returns>
        public bool NMCSetAxisRunMode(int axis,int mode)
        {
            // mode is narrowed to ushort; the documented values are 100, 101 and 102.
            var result=LTDMC.nmc_set_axis_run_mode(_CardId,(ushort)axis,(ushort)mode);
            OutputMethodCall("nmc_set_axis_run_mode", result, new object[] {_CardId,(ushort)axis,(ushort)mode });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }

        public bool NMCGetAxisErrCode(int axis, ref int errcode)
        {
            // errcode is widened and assigned only on success.
            ushort errcode1 = 0;
            var result = LTDMC.nmc_get_axis_errcode(_CardId, (ushort)axis, ref errcode1);
            if (!IsOk(result))
            {
                OutputMethodCall("nmc_get_axis_errcode", result, new object[] { _CardId, (ushort)axis, errcode1 });
                return false;
            }
            errcode = errcode1;
            return true;
        }
        public bool NMCClearAxisErrCode(int axis)
        {
            // Clears the error code of the axis.
            var result = LTDMC.nmc_clear_axis_errcode(_CardId, (ushort)axis);
            OutputMethodCall("nmc_clear_axis_errcode", result, new object[] { _CardId,(ushort)axis });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        #endregion

        #region 恢复出厂设置
        public bool OriginalReset()
        {
            // Card-wide reset to factory settings.
            var result = LTDMC.dmc_original_reset(_CardId);
            OutputMethodCall("dmc_original_reset", result, new object[] { _CardId });
            return IsOk(result);
        }
        #endregion

        #region EtherCAT 兼容测试函数
        public bool NMCWriteRXPDO(int port, int addr, int len, uint value)
        {
            // When CheckConnect fails, the method returns false without calling the library or
            // reporting anything.
            if (!CheckConnect()) return false;
            var result = LTDMC.nmc_write_rxpdo_extra(_CardId, (ushort)port, (ushort)addr, (ushort)len, value);
            OutputMethodCall("nmc_write_rxpdo_extra", result, new object[] { _CardId, (ushort)port, (ushort)addr, (ushort)len, value });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        public bool NMCReadRXPDO(int port, int addr, int len, ref uint value)
        {
            if (!CheckConnect()) return false;
            // Same connection guard. value comes back through the ref.
            var result = LTDMC.nmc_read_rxpdo_extra(_CardId, (ushort)port, (ushort)addr, (ushort)len, ref value);
            OutputMethodCall("nmc_read_rxpdo_extra", result, new object[] { _CardId, (ushort)port, (ushort)addr, (ushort)len, value});
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        public bool NMCReadTXPDO(int port, int addr, int len, ref uint value)
        {
            if (!CheckConnect()) return false;
            // TX counterpart of NMCReadRXPDO, with the same guard and casts.
            var result = LTDMC.nmc_read_txpdo_extra(_CardId, (ushort)port, (ushort)addr, (ushort)len, ref value);
            OutputMethodCall("nmc_read_txpdo_extra", result, new object[] { _CardId, (ushort)port, (ushort)addr, (ushort)len, value });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        public bool NMCSetAxisIOOut(int axis, uint state)
        {
            if (!CheckConnect()) return false;
            // Writes the axis output bits from state after the connection guard.
            var result = LTDMC.nmc_set_axis_io_out(_CardId, (ushort)axis, state);
            OutputMethodCall("nmc_set_axis_io_out", result, new object[] { _CardId, (ushort)axis, state });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        public bool NMCGetAxisIOOut(int axis, ref uint state)
        {
            if (!CheckConnect()) return false;
            // The output state is the library's return value, so after the guard the method
            // returns true with no status check.
            state = LTDMC.nmc_get_axis_io_out(_CardId, (ushort)axis);
            return true;
        }
        public bool NMCGetAxisIOIn(int axis, ref uint state)
        {
            if (!CheckConnect()) return false;
            // The input bits are read the same way as the outputs.
            state =LTDMC.nmc_get_axis_io_in(_CardId, (ushort)axis);
            return true;
        }
        /// <summary>
        /// 开始链接指定通讯端口的从站
        /// </summary>
        /// <param name="ch"></param>
        /// <param name="info"></param>
        /// <returns></returns>
        public bool NMCStartConnect(int ch, ref ushort [] info)
        {
            // A 1024-entry scratch array receives the info, and count says how many entries are
            // valid.
            ushort[] infoArray = new ushort[1024];
            ushort count = 0;
            var result = LTDMC.nmc_start_connect(_CardId, (ushort)ch, infoArray, ref count);
            OutputMethodCall("nmc_start_connect", result, new object[] { _CardId,(ushort)ch,infoArray,count });
            if (!IsOk(result))
            {
                return false;
            }
            // Only on success is info replaced, with a new array of count entries. Example: count
            // 3 copies entries 0 to 2.
            info = new ushort[count];
            for (int i = 0; i < count; i++)
            {
                info[i] = infoArray[i];
            }
            return true;
        }
        /// <summary>
        /// 获取轴厂商ID和产品代码信息
        /// </summary>
        /// <param name="axis"></param>
        /// <param name="info"></param>
        /// <returns></returns>
        public bool NMCGetVendorInfo(int axis, ref string info)
        {
            // 1024 bytes of space. count gives how many bytes hold the text.
            byte[] pbyte = new byte[1024];
            ushort count = 0;
            var result = LTDMC.nmc_get_vendor_info(_CardId, (ushort)axis,pbyte,ref count);
            OutputMethodCall("nmc_get_vendor_info", result, new object[] {_CardId,(ushort)axis,pbyte,count });
            if (!IsOk(result))
            {
                return false;
            }
            // Decodes exactly count bytes as UTF-8, so trailing zeros are never read. count 0
            // gives an empty string.
            info = Encoding.UTF8.GetString(pbyte, 0, count);
            return true;
        }

        /// <summary>
        /// NMCGetSlaveTypeInfo, NMCGetSlaveNameInfo and NMCGetSlaveVersionInfo follow
        /// NMCGetVendorInfo: a 1024-byte buffer, with count bytes decoded only on success.
        /// </summary>
        public bool NMCGetSlaveTypeInfo(int axis, ref string info)
        {
            byte[] pbyte = new byte[1024];
            ushort count = 0;
            var result = LTDMC.nmc_get_slave_type_info(_CardId, (ushort)axis, pbyte, ref count);
            OutputMethodCall("nmc_get_slave_type_info", result, new object[] { _CardId, (ushort)axis, pbyte, count });
            if (!IsOk(result))
            {
                return false;
            }
            info = Encoding.UTF8.GetString(pbyte, 0, count);
            return true;
        }
        public bool NMCGetSlaveNameInfo(int axis, ref string info)
        {
            byte[] pbyte = new byte[1024];
            ushort count = 0;
            var result = LTDMC.nmc_get_slave_name_info(_CardId, (ushort)axis, pbyte, ref count);
            OutputMethodCall("nmc_get_slave_name_info",result, new object[] { _CardId, (ushort)axis ,pbyte,count});
            if (!IsOk(result))
            {
                return false;
            }
            info = Encoding.UTF8.GetString(pbyte, 0, count);
            return true;
        }
        public bool NMCGetSlaveVersionInfo(int axis, ref string info)
        {
            byte[] pbyte = new byte[1024];
            ushort count = 0;
            var result = LTDMC.nmc_get_slave_version_info(_CardId, (ushort)axis, pbyte, ref count);
            OutputMethodCall("nmc_get_slave_version_info", result, new object[] { _CardId, (ushort)axis, pbyte, count });
            if (!IsOk(result))
            {
                return false;
            }
            info = Encoding.UTF8.GetString(pbyte, 0, count);
            return true;
        }
        public bool NMCWriteParamter(int axis, int index, int subindex, uint data)
        {
            // axis, index and subindex are narrowed to ushort; data passes as a uint.
            var result = LTDMC.nmc_write_parameter(_CardId, (ushort)axis,(ushort)index,(ushort)subindex,data);
            OutputMethodCall("nmc_write_parameter", result, new object[] { _CardId,(ushort)axis,(ushort)index,(ushort)subindex,data });
            if (!IsOk(result))
            {
                return false;
            }

            return true;
        }
        public bool NMCReadParamter(int axis, int index, int subindex, ref uint data)
        {
            // data comes back through the ref and is reported on every call.
            var result = LTDMC.nmc_read_parameter(_CardId, (ushort)axis, (ushort)index, (ushort)subindex,ref data);
            OutputMethodCall("nmc_read_parameter", result, new object[] { _CardId, (ushort)axis, (ushort)index, (ushort)subindex, data });
            if (!IsOk(result))
            {
                return false;
            }

            return true;
        }
        public bool NMCReadParamterAttr(int axis, int index, int subindex, ref uint data)
        {
            // Reads the attributes for the same index and subindex pair through the ref.
            var result = LTDMC.nmc_read_parameter_attributes(_CardId, (ushort)axis, (ushort)index, (ushort)subindex, ref data);
            OutputMethodCall("nmc_read_parameter_attributes", result, new object[] { _CardId, (ushort)axis, (ushort)index, (ushort)subindex, data });
            if (!IsOk(result))
            {
                return false;
            }

            return true;
        }
        public bool NMCWriteSlaveEEPROM(int axis)
        {
            // Writes the slave EEPROM for the axis.
            var result = LTDMC.nmc_write_slave_eeprom(_CardId, (ushort)axis);
            OutputMethodCall("nmc_write_slave_eeprom", result, new object[] { _CardId, (ushort)axis });
            if (!IsOk(result))
            {
                return false;
            }

            return true;
        }

        public bool NMCGetCmdCycleTime(int port, ref uint cmdtime)
        {
            // Per-port command cycle time through the ref, reported each call.
            var result = LTDMC.nmc_get_cmdcycletime(_CardId, (ushort)port,ref cmdtime);
            OutputMethodCall("nmc_get_cmdcycletime", result, new object[] {_CardId,port,cmdtime });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        public bool NMCGetCycleTime(int port, ref uint time)
        {
            // Port-selectable form of the cycle-time read, not fixed to port 1.
            var result = LTDMC.nmc_get_cycletime(_CardId, (ushort)port,ref time);
            OutputMethodCall("nmc_get_cycletime", result, new object[] { _CardId, port,time });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        public bool NMCSetCmdCycleTime(int port, uint cmdtime)
        {
            // Command cycle time for a chosen port, as a uint.
            var result = LTDMC.nmc_set_cmdcycletime(_CardId, (ushort)port, cmdtime);
            OutputMethodCall("nmc_set_cmdcycletime", result, new object[] { _CardId, port, cmdtime });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        public bool NMCSetCycleTime(int port, uint time)
        {
            // Port-selectable cycle-time setter. The (int) overload fixes the port at 1.
            var result = LTDMC.nmc_set_cycletime(_CardId,(ushort)port,time);
            OutputMethodCall("nmc_set_cycletime", result, new object[] { _CardId, port,time});
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        public bool NMCStartLog(int port, ushort node,bool enable)
        {
            // enable becomes 1 or 0 for the log on port and node.
            var result = LTDMC.nmc_start_log(_CardId, (ushort)port, node, (ushort)(enable?1:0));
            OutputMethodCall("nmc_start_log", result, new object[] { _CardId, port, node, (ushort)(enable?1:0) });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        public bool NMCGetLog(int port, ushort node, uint[] data)
        {
            // data is a caller-allocated uint array passed as-is to receive the log.
            var result = LTDMC.nmc_get_log(_CardId, (ushort)port, node, data);
            OutputMethodCall("nmc_get_log", result, new object[] { _CardId, port, node, data });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
        public bool NMCConfigAutoLog(bool enable, ushort dir, ushort byte_index,ushort mask, ushort condition, ushort counter)
        {
            // Calls nmc_config_atuo_log with enable as 1 or 0 and the other ushort values
            // unchanged.
            var result = LTDMC.nmc_config_atuo_log(_CardId, (ushort)(enable?1:0), dir, byte_index, mask, condition, counter);
            OutputMethodCall("nmc_config_atuo_log", result, new object[] { _CardId, (ushort)(enable?1:0), dir, byte_index, mask, condition, counter });
            if (!IsOk(result))
            {
                return false;
            }
            return true;
        }
       
        public bool NMCGetLogState(int port, ref uint state)
        {
            // Log state through the ref, reported only on failure.
            var result = LTDMC.nmc_get_log_state(_CardId, (ushort)port, ref state);
            if (!IsOk(result))
            {
                OutputMethodCall("nmc_get_log_state", result, new object[] { _CardId, port, state});
                return false;
            }
            return true;
        }

        public bool NMCDriverReset(ushort axis)
        {
            // Resets the drive of the axis, with a report only on failure.
            var result = LTDMC.nmc_driver_reset(_CardId, axis);
            if (!IsOk(result))
            {
                OutputMethodCall("nmc_driver_reset", result,  new object[] {_CardId, axis });
                return false;
            }
            return true;
        }
        #endregion
    }
}
