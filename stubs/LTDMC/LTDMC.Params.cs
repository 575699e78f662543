// Stand-in for the LTDMC motion-card driver: settings that the card only keeps and gives back.
// Each pair stores what its set call sent, per card and key, in the card's parameter store.

namespace DMC
{
    public static partial class LTDMC
    {
        public static short dmc_SetLtcOutMode(ushort CardNo, ushort axis, ushort enable, ushort bitno)
        {
            return Put(CardNo, "dmc_GetLtcOutMode", Key(axis), enable, bitno);
        }

        /// <summary>
        /// Nothing reaches the card in this stub: a get call gives back only what the matching set
        /// call stored. Before any such set call, v stays null and the ref arguments keep whatever
        /// the caller passed in. The card itself reports its current setting instead.
        /// </summary>
        public static short dmc_GetLtcOutMode(ushort CardNo, ushort axis, ref ushort enable, ref ushort bitno)
        {
            object[] v;
            short result = Take(CardNo, "dmc_GetLtcOutMode", Key(axis), out v);
            if (v != null) { enable = (ushort)v[0]; bitno = (ushort)v[1]; }
            return result;
        }

        public static short dmc_compare_set_config(ushort CardNo, ushort axis, ushort enable, ushort cmp_source)
        {
            return Put(CardNo, "dmc_compare_get_config", Key(axis), enable, cmp_source);
        }

        public static short dmc_compare_get_config(ushort CardNo, ushort axis, ref ushort enable, ref ushort cmp_source)
        {
            object[] v;
            short result = Take(CardNo, "dmc_compare_get_config", Key(axis), out v);
            if (v != null) { enable = (ushort)v[0]; cmp_source = (ushort)v[1]; }
            return result;
        }

        public static short dmc_compare_set_config_extern(ushort CardNo, ushort enable, ushort cmp_source)
        {
            return Put(CardNo, "dmc_compare_get_config_extern", Key(), enable, cmp_source);
        }

        public static short dmc_compare_get_config_extern(ushort CardNo, ref ushort enable, ref ushort cmp_source)
        {
            object[] v;
            short result = Take(CardNo, "dmc_compare_get_config_extern", Key(), out v);
            if (v != null) { enable = (ushort)v[0]; cmp_source = (ushort)v[1]; }
            return result;
        }

        public static short dmc_conti_set_blend(ushort CardNo, ushort Crd, ushort enable)
        {
            return Put(CardNo, "dmc_conti_get_blend", Key(Crd), enable);
        }

        public static short dmc_conti_get_blend(ushort CardNo, ushort Crd, ref ushort enable)
        {
            object[] v;
            short result = Take(CardNo, "dmc_conti_get_blend", Key(Crd), out v);
            if (v != null) { enable = (ushort)v[0]; }
            return result;
        }

        public static short dmc_conti_set_da_follow_speed(ushort CardNo, ushort crd, ushort channel, double maxvel, double maxvalue, double acc_offset, double dec_offset, double acc_dist, double dec_dist)
        {
            return Put(CardNo, "dmc_conti_get_da_follow_speed", Key(crd, channel), maxvel, maxvalue, acc_offset, dec_offset, acc_dist, dec_dist);
        }

        public static short dmc_conti_get_da_follow_speed(ushort CardNo, ushort crd, ushort channel, ref double maxvel, ref double maxvalue, ref double acc_offset, ref double dec_offset, ref double acc_dist, ref double dec_dist)
        {
            object[] v;
            short result = Take(CardNo, "dmc_conti_get_da_follow_speed", Key(crd, channel), out v);
            if (v != null) { maxvel = (double)v[0]; maxvalue = (double)v[1]; acc_offset = (double)v[2]; dec_offset = (double)v[3]; acc_dist = (double)v[4]; dec_dist = (double)v[5]; }
            return result;
        }

        public static short dmc_conti_set_involute_mode(ushort CardNo, ushort Crd, ushort mode)
        {
            return Put(CardNo, "dmc_conti_get_involute_mode", Key(Crd), mode);
        }

        public static short dmc_conti_get_involute_mode(ushort CardNo, ushort Crd, ref ushort mode)
        {
            object[] v;
            short result = Take(CardNo, "dmc_conti_get_involute_mode", Key(Crd), out v);
            if (v != null) { mode = (ushort)v[0]; }
            return result;
        }

        public static short dmc_conti_set_lookahead_mode(ushort CardNo, ushort Crd, ushort enable, int LookaheadSegments, double PathError, double LookaheadAcc)
        {
            return Put(CardNo, "dmc_conti_get_lookahead_mode", Key(Crd), enable, LookaheadSegments, PathError, LookaheadAcc);
        }

        public static short dmc_conti_get_lookahead_mode(ushort CardNo, ushort Crd, ref ushort enable, ref int LookaheadSegments, ref double PathError, ref double LookaheadAcc)
        {
            object[] v;
            short result = Take(CardNo, "dmc_conti_get_lookahead_mode", Key(Crd), out v);
            if (v != null) { enable = (ushort)v[0]; LookaheadSegments = (int)v[1]; PathError = (double)v[2]; LookaheadAcc = (double)v[3]; }
            return result;
        }

        public static short dmc_conti_set_pause_output(ushort CardNo, ushort Crd, ushort action, int mask, int state)
        {
            return Put(CardNo, "dmc_conti_get_pause_output", Key(Crd), action, mask, state);
        }

        public static short dmc_conti_get_pause_output(ushort CardNo, ushort Crd, ref ushort action, ref int mask, ref int state)
        {
            object[] v;
            short result = Take(CardNo, "dmc_conti_get_pause_output", Key(Crd), out v);
            if (v != null) { action = (ushort)v[0]; mask = (int)v[1]; state = (int)v[2]; }
            return result;
        }

        public static short dmc_conti_set_pwm_follow_speed(ushort CardNo, ushort Crd, ushort pwm_no, ushort mode, double MaxVel, double MaxValue, double OutValue)
        {
            return Put(CardNo, "dmc_conti_get_pwm_follow_speed", Key(Crd, pwm_no), mode, MaxVel, MaxValue, OutValue);
        }

        public static short dmc_conti_get_pwm_follow_speed(ushort CardNo, ushort Crd, ushort pwm_no, ref ushort mode, ref double MaxVel, ref double MaxValue, ref double OutValue)
        {
            object[] v;
            short result = Take(CardNo, "dmc_conti_get_pwm_follow_speed", Key(Crd, pwm_no), out v);
            if (v != null) { mode = (ushort)v[0]; MaxVel = (double)v[1]; MaxValue = (double)v[2]; OutValue = (double)v[3]; }
            return result;
        }

        public static short dmc_conti_set_s_profile(ushort CardNo, ushort Crd, ushort s_mode, double s_para)
        {
            return Put(CardNo, "dmc_conti_get_s_profile", Key(Crd, s_mode), s_para);
        }

        public static short dmc_conti_get_s_profile(ushort CardNo, ushort Crd, ushort s_mode, ref double s_para)
        {
            object[] v;
            short result = Take(CardNo, "dmc_conti_get_s_profile", Key(Crd, s_mode), out v);
            if (v != null) { s_para = (double)v[0]; }
            return result;
        }

        public static short dmc_set_alm_mode(ushort CardNo, ushort axis, ushort enablep, ushort alm_logicp, ushort alm_actionp)
        {
            return Put(CardNo, "dmc_get_alm_mode", Key(axis), enablep, alm_logicp, alm_actionp);
        }

        public static short dmc_get_alm_mode(ushort CardNo, ushort axis, ref ushort enablep, ref ushort alm_logicp, ref ushort alm_actionp)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_alm_mode", Key(axis), out v);
            if (v != null) { enablep = (ushort)v[0]; alm_logicp = (ushort)v[1]; alm_actionp = (ushort)v[2]; }
            return result;
        }

        public static short dmc_set_arc_limit(ushort CardNo, ushort Crd, ushort Enable, double MaxCenAcc, double MaxArcError)
        {
            return Put(CardNo, "dmc_get_arc_limit", Key(Crd), Enable, MaxCenAcc, MaxArcError);
        }

        public static short dmc_get_arc_limit(ushort CardNo, ushort Crd, ref ushort Enable, ref double MaxCenAcc, ref double MaxArcError)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_arc_limit", Key(Crd), out v);
            if (v != null) { Enable = (ushort)v[0]; MaxCenAcc = (double)v[1]; MaxArcError = (double)v[2]; }
            return result;
        }

        public static short dmc_set_axis_io_map(ushort CardNo, ushort Axis, ushort IoType, ushort MapIoType, ushort MapIoIndex, double Filter)
        {
            return Put(CardNo, "dmc_get_axis_io_map", Key(Axis, IoType), MapIoType, MapIoIndex, Filter);
        }

        public static short dmc_get_axis_io_map(ushort CardNo, ushort Axis, ushort IoType, ref ushort MapIoType, ref ushort MapIoIndex, ref double Filter)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_axis_io_map", Key(Axis, IoType), out v);
            if (v != null) { MapIoType = (ushort)v[0]; MapIoIndex = (ushort)v[1]; Filter = (double)v[2]; }
            return result;
        }

        public static short dmc_set_backlash_unit(ushort CardNo, ushort axis, double backlash)
        {
            return Put(CardNo, "dmc_get_backlash_unit", Key(axis), backlash);
        }

        public static short dmc_get_backlash_unit(ushort CardNo, ushort axis, ref double backlash)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_backlash_unit", Key(axis), out v);
            if (v != null) { backlash = (double)v[0]; }
            return result;
        }

        public static short dmc_set_counter_inmode(ushort CardNo, ushort axis, ushort mode)
        {
            return Put(CardNo, "dmc_get_counter_inmode", Key(axis), mode);
        }

        public static short dmc_get_counter_inmode(ushort CardNo, ushort axis, ref ushort mode)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_counter_inmode", Key(axis), out v);
            if (v != null) { mode = (ushort)v[0]; }
            return result;
        }

        public static short dmc_set_da_enable(ushort CardNo, ushort enable)
        {
            return Put(CardNo, "dmc_get_da_enable", Key(), enable);
        }

        public static short dmc_get_da_enable(ushort CardNo, ref ushort enable)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_da_enable", Key(), out v);
            if (v != null) { enable = (ushort)v[0]; }
            return result;
        }

        public static short dmc_set_da_output(ushort CardNo, ushort channel, double Vout)
        {
            return Put(CardNo, "dmc_get_da_output", Key(channel), Vout);
        }

        public static short dmc_get_da_output(ushort CardNo, ushort channel, ref double Vout)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_da_output", Key(channel), out v);
            if (v != null) { Vout = (double)v[0]; }
            return result;
        }

        public static short dmc_set_dec_stop_time(ushort CardNo, ushort Axis, double Stop_time)
        {
            return Put(CardNo, "dmc_get_dec_stop_time", Key(Axis), Stop_time);
        }

        public static short dmc_get_dec_stop_time(ushort CardNo, ushort Axis, ref double Stop_time)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_dec_stop_time", Key(Axis), out v);
            if (v != null) { Stop_time = (double)v[0]; }
            return result;
        }

        public static short dmc_set_el_mode(ushort CardNo, ushort Axis, ushort EL_enable, ushort EL_logic, ushort EL_mode)
        {
            return Put(CardNo, "dmc_get_el_mode", Key(Axis), EL_enable, EL_logic, EL_mode);
        }

        public static short dmc_get_el_mode(ushort CardNo, ushort Axis, ref ushort EL_enable, ref ushort EL_logic, ref ushort EL_mode)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_el_mode", Key(Axis), out v);
            if (v != null) { EL_enable = (ushort)v[0]; EL_logic = (ushort)v[1]; EL_mode = (ushort)v[2]; }
            return result;
        }

        public static short dmc_set_emg_mode(ushort CardNo, ushort Axis, ushort enablep, ushort emg_logicp)
        {
            return Put(CardNo, "dmc_get_emg_mode", Key(Axis), enablep, emg_logicp);
        }

        public static short dmc_get_emg_mode(ushort CardNo, ushort Axis, ref ushort enablep, ref ushort emg_logicp)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_emg_mode", Key(Axis), out v);
            if (v != null) { enablep = (ushort)v[0]; emg_logicp = (ushort)v[1]; }
            return result;
        }

        public static short dmc_set_encoder_da_follow_enable(ushort CardNo, ushort axis, ushort peable)
        {
            return Put(CardNo, "dmc_get_encoder_da_follow_enable", Key(axis), peable);
        }

        public static short dmc_get_encoder_da_follow_enable(ushort CardNo, ushort axis, ref ushort peable)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_encoder_da_follow_enable", Key(axis), out v);
            if (v != null) { peable = (ushort)v[0]; }
            return result;
        }

        public static short dmc_set_equiv(ushort CardNo, ushort axis, double equiv)
        {
            return Put(CardNo, "dmc_get_equiv", Key(axis), equiv);
        }

        public static short dmc_get_equiv(ushort CardNo, ushort axis, ref double equiv)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_equiv", Key(axis), out v);
            if (v != null) { equiv = (double)v[0]; }
            return result;
        }

        public static short dmc_set_erc_mode(ushort CardNo, ushort axis, ushort enable, ushort erc_logic, ushort erc_width, ushort erc_off_time)
        {
            return Put(CardNo, "dmc_get_erc_mode", Key(axis), enable, erc_logic, erc_width, erc_off_time);
        }

        public static short dmc_get_erc_mode(ushort CardNo, ushort axis, ref ushort enable, ref ushort erc_logic, ref ushort erc_width, ref ushort erc_off_time)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_erc_mode", Key(axis), out v);
            if (v != null) { enable = (ushort)v[0]; erc_logic = (ushort)v[1]; erc_width = (ushort)v[2]; erc_off_time = (ushort)v[3]; }
            return result;
        }

        /// <summary>
        /// The stub keeps this position and returns it unchanged from dmc_get_extra_encoder. On the
        /// card, the extra encoder counter keeps counting input pulses after it is set, so later
        /// reads move with the encoder.
        /// </summary>
        public static short dmc_set_extra_encoder(ushort CardNo, ushort ch, int pos)
        {
            return Put(CardNo, "dmc_get_extra_encoder", Key(ch), pos);
        }

        public static short dmc_get_extra_encoder(ushort CardNo, ushort ch, ref int pos)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_extra_encoder", Key(ch), out v);
            if (v != null) { pos = (int)v[0]; }
            return result;
        }

        public static short dmc_set_extra_encoder_mode(ushort CardNo, ushort ch, ushort mode, ushort multi)
        {
            return Put(CardNo, "dmc_get_extra_encoder_mode", Key(ch), mode, multi);
        }

        public static short dmc_get_extra_encoder_mode(ushort CardNo, ushort ch, ref ushort modeget, ref ushort multiget)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_extra_encoder_mode", Key(ch), out v);
            if (v != null) { modeget = (ushort)v[0]; multiget = (ushort)v[1]; }
            return result;
        }

        public static short dmc_set_ez_mode(ushort CardNo, ushort axis, ushort enableP, ushort ez_closeP, double filter)
        {
            return Put(CardNo, "dmc_get_ez_mode", Key(axis), enableP, ez_closeP, filter);
        }

        public static short dmc_get_ez_mode(ushort CardNo, ushort axis, ref ushort enableP, ref ushort ez_closeP, ref double filter)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_ez_mode", Key(axis), out v);
            if (v != null) { enableP = (ushort)v[0]; ez_closeP = (ushort)v[1]; filter = (double)v[2]; }
            return result;
        }

        public static short dmc_set_factor_error(ushort CardNo, ushort axis, double factor, int error)
        {
            return Put(CardNo, "dmc_get_factor_error", Key(axis), factor, error);
        }

        public static short dmc_get_factor_error(ushort CardNo, ushort axis, ref double factor, ref int error)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_factor_error", Key(axis), out v);
            if (v != null) { factor = (double)v[0]; error = (int)v[1]; }
            return result;
        }

        public static short dmc_set_gear_follow_profile(ushort CardNo, ushort axis, ushort enable, ushort master, double ratio)
        {
            return Put(CardNo, "dmc_get_gear_follow_profile", Key(axis), enable, master, ratio);
        }

        public static short dmc_get_gear_follow_profile(ushort CardNo, ushort axis, ref ushort enable, ref ushort master, ref double ratio)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_gear_follow_profile", Key(axis), out v);
            if (v != null) { enable = (ushort)v[0]; master = (ushort)v[1]; ratio = (double)v[2]; }
            return result;
        }

        public static short dmc_set_grant_error_protect(ushort CardNo, ushort axis, ushort enable, uint dstp_error, uint emg_error)
        {
            return Put(CardNo, "dmc_get_grant_error_protect", Key(axis), enable, dstp_error, emg_error);
        }

        public static short dmc_get_grant_error_protect(ushort CardNo, ushort axis, ref ushort enable, ref uint dstp_error, ref uint emg_error)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_grant_error_protect", Key(axis), out v);
            if (v != null) { enable = (ushort)v[0]; dstp_error = (uint)v[1]; emg_error = (uint)v[2]; }
            return result;
        }

        public static short dmc_set_handwheel_channel(ushort CardNo, ushort index)
        {
            return Put(CardNo, "dmc_get_handwheel_channel", Key(), index);
        }

        public static short dmc_get_handwheel_channel(ushort CardNo, ref ushort index)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_handwheel_channel", Key(), out v);
            if (v != null) { index = (ushort)v[0]; }
            return result;
        }

        /// <summary>
        /// As with the extra encoder, the stub returns only the position set here. On the card, the
        /// handwheel counter changes as the handwheel turns.
        /// </summary>
        public static short dmc_set_handwheel_encoder(ushort CardNo, ushort ch, int pos)
        {
            return Put(CardNo, "dmc_get_handwheel_encoder", Key(ch), pos);
        }

        public static short dmc_get_handwheel_encoder(ushort CardNo, ushort ch, ref int pos)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_handwheel_encoder", Key(ch), out v);
            if (v != null) { pos = (int)v[0]; }
            return result;
        }

        public static short dmc_set_handwheel_inmode(ushort CardNo, ushort axis, ushort inmode, int multi, double vh)
        {
            return Put(CardNo, "dmc_get_handwheel_inmode", Key(axis), inmode, multi, vh);
        }

        public static short dmc_get_handwheel_inmode(ushort CardNo, ushort axis, ref ushort inmode, ref int multi, ref double vh)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_handwheel_inmode", Key(axis), out v);
            if (v != null) { inmode = (ushort)v[0]; multi = (int)v[1]; vh = (double)v[2]; }
            return result;
        }

        public static short dmc_set_home_pin_logic(ushort CardNo, ushort Axis, ushort orgp, double filter)
        {
            return Put(CardNo, "dmc_get_home_pin_logic", Key(Axis), orgp, filter);
        }

        public static short dmc_get_home_pin_logic(ushort CardNo, ushort Axis, ref ushort orgp, ref double filter)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_home_pin_logic", Key(Axis), out v);
            if (v != null) { orgp = (ushort)v[0]; filter = (double)v[1]; }
            return result;
        }

        public static short dmc_set_home_profile_unit(ushort CardNo, ushort axis, double low_vel, double high_vel, double tacc, double tdec)
        {
            return Put(CardNo, "dmc_get_home_profile_unit", Key(axis), low_vel, high_vel, tacc, tdec);
        }

        public static short dmc_get_home_profile_unit(ushort CardNo, ushort axis, ref double low_vel, ref double high_vel, ref double tacc, ref double tdec)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_home_profile_unit", Key(axis), out v);
            if (v != null) { low_vel = (double)v[0]; high_vel = (double)v[1]; tacc = (double)v[2]; tdec = (double)v[3]; }
            return result;
        }

        public static short dmc_set_homelatch_mode(ushort CardNo, ushort axis, ushort enable, ushort logic, ushort source)
        {
            return Put(CardNo, "dmc_get_homelatch_mode", Key(axis), enable, logic, source);
        }

        public static short dmc_get_homelatch_mode(ushort CardNo, ushort axis, ref ushort enable, ref ushort logic, ref ushort source)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_homelatch_mode", Key(axis), out v);
            if (v != null) { enable = (ushort)v[0]; logic = (ushort)v[1]; source = (ushort)v[2]; }
            return result;
        }

        public static short dmc_set_homemode(ushort CardNo, ushort Axis, ushort home_dirp, double Vel, ushort mode, ushort lates_encp)
        {
            return Put(CardNo, "dmc_get_homemode", Key(Axis), home_dirp, Vel, mode, lates_encp);
        }

        public static short dmc_get_homemode(ushort CardNo, ushort Axis, ref ushort home_dirp, ref double Vel, ref ushort mode, ref ushort lates_encp)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_homemode", Key(Axis), out v);
            if (v != null) { home_dirp = (ushort)v[0]; Vel = (double)v[1]; mode = (ushort)v[2]; lates_encp = (ushort)v[3]; }
            return result;
        }

        public static short dmc_set_inp_mode(ushort CardNo, ushort axis, ushort enablep, ushort inp_logicp)
        {
            return Put(CardNo, "dmc_get_inp_mode", Key(axis), enablep, inp_logicp);
        }

        public static short dmc_get_inp_mode(ushort CardNo, ushort axis, ref ushort enablep, ref ushort inp_logicp)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_inp_mode", Key(axis), out v);
            if (v != null) { enablep = (ushort)v[0]; inp_logicp = (ushort)v[1]; }
            return result;
        }

        public static short dmc_set_io_count_mode(ushort CardNo, ushort bitno, ushort mode, double filter)
        {
            return Put(CardNo, "dmc_get_io_count_mode", Key(bitno), mode, filter);
        }

        public static short dmc_get_io_count_mode(ushort CardNo, ushort bitno, ref ushort mode, ref double filter)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_io_count_mode", Key(bitno), out v);
            if (v != null) { mode = (ushort)v[0]; filter = (double)v[1]; }
            return result;
        }

        /// <summary>
        /// The stub never counts input edges. dmc_get_io_count_value returns exactly the last value
        /// written here, whereas the card increments this counter on the input in the mode chosen
        /// by dmc_set_io_count_mode.
        /// </summary>
        public static short dmc_set_io_count_value(ushort CardNo, ushort bitno, uint CountValue)
        {
            return Put(CardNo, "dmc_get_io_count_value", Key(bitno), CountValue);
        }

        public static short dmc_get_io_count_value(ushort CardNo, ushort bitno, ref uint CountValue)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_io_count_value", Key(bitno), out v);
            if (v != null) { CountValue = (uint)v[0]; }
            return result;
        }

        public static short dmc_set_io_dstp_mode(ushort CardNo, ushort Axis, ushort enablep, ushort logicp)
        {
            return Put(CardNo, "dmc_get_io_dstp_mode", Key(Axis), enablep, logicp);
        }

        public static short dmc_get_io_dstp_mode(ushort CardNo, ushort Axis, ref ushort enablep, ref ushort logicp)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_io_dstp_mode", Key(Axis), out v);
            if (v != null) { enablep = (ushort)v[0]; logicp = (ushort)v[1]; }
            return result;
        }

        public static short dmc_set_io_map_virtual(ushort CardNo, ushort Bitno, ushort MapIoType, ushort MapIoIndex, double Filter)
        {
            return Put(CardNo, "dmc_get_io_map_virtual", Key(Bitno), MapIoType, MapIoIndex, Filter);
        }

        public static short dmc_get_io_map_virtual(ushort CardNo, ushort Bitno, ref ushort MapIoType, ref ushort MapIoIndex, ref double Filter)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_io_map_virtual", Key(Bitno), out v);
            if (v != null) { MapIoType = (ushort)v[0]; MapIoIndex = (ushort)v[1]; Filter = (double)v[2]; }
            return result;
        }

        public static short dmc_set_latch_mode(ushort CardNo, ushort axis, ushort all_enable, ushort latch_source, ushort triger_chunnel)
        {
            return Put(CardNo, "dmc_get_latch_mode", Key(axis), all_enable, latch_source, triger_chunnel);
        }

        public static short dmc_get_latch_mode(ushort CardNo, ushort axis, ref ushort all_enable, ref ushort latch_source, ref ushort triger_chunnel)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_latch_mode", Key(axis), out v);
            if (v != null) { all_enable = (ushort)v[0]; latch_source = (ushort)v[1]; triger_chunnel = (ushort)v[2]; }
            return result;
        }

        public static short dmc_set_latch_stop_time(ushort CardNo, ushort axis, int time)
        {
            return Put(CardNo, "dmc_get_latch_stop_time", Key(axis), time);
        }

        public static short dmc_get_latch_stop_time(ushort CardNo, ushort axis, ref int time)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_latch_stop_time", Key(axis), out v);
            if (v != null) { time = (int)v[0]; }
            return result;
        }

        public static short dmc_set_ltc_mode(ushort CardNo, ushort axis, ushort ltc_logic, ushort ltc_mode, double filter)
        {
            return Put(CardNo, "dmc_get_ltc_mode", Key(axis), ltc_logic, ltc_mode, filter);
        }

        public static short dmc_get_ltc_mode(ushort CardNo, ushort axis, ref ushort ltc_logic, ref ushort ltc_mode, ref double filter)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_ltc_mode", Key(axis), out v);
            if (v != null) { ltc_logic = (ushort)v[0]; ltc_mode = (ushort)v[1]; filter = (double)v[2]; }
            return result;
        }

        public static short dmc_set_profile(ushort CardNo, ushort Axis, double Min_Vel, double Max_Vel, double Tacc, double Tdec, double Stop_vel)
        {
            return Put(CardNo, "dmc_get_profile", Key(Axis), Min_Vel, Max_Vel, Tacc, Tdec, Stop_vel);
        }

        public static short dmc_get_profile(ushort CardNo, ushort Axis, ref double Min_Vel, ref double Max_Vel, ref double Tacc, ref double Tdec, ref double Stop_vel)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_profile", Key(Axis), out v);
            if (v != null) { Min_Vel = (double)v[0]; Max_Vel = (double)v[1]; Tacc = (double)v[2]; Tdec = (double)v[3]; Stop_vel = (double)v[4]; }
            return result;
        }

        public static short dmc_set_pulse_outmode(ushort CardNo, ushort Axis, ushort Outmode)
        {
            return Put(CardNo, "dmc_get_pulse_outmode", Key(Axis), Outmode);
        }

        public static short dmc_get_pulse_outmode(ushort CardNo, ushort Axis, ref ushort Outmode)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_pulse_outmode", Key(Axis), out v);
            if (v != null) { Outmode = (ushort)v[0]; }
            return result;
        }

        public static short dmc_set_pwm_enable(ushort CardNo, ushort enable)
        {
            return Put(CardNo, "dmc_get_pwm_enable", Key(), enable);
        }

        public static short dmc_get_pwm_enable(ushort CardNo, ref ushort enable)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_pwm_enable", Key(), out v);
            if (v != null) { enable = (ushort)v[0]; }
            return result;
        }

        public static short dmc_set_pwm_onoff_duty(ushort CardNo, ushort PwmNo, double fOnDuty, double fOffDuty)
        {
            return Put(CardNo, "dmc_get_pwm_onoff_duty", Key(PwmNo), fOnDuty, fOffDuty);
        }

        public static short dmc_get_pwm_onoff_duty(ushort CardNo, ushort PwmNo, ref double fOnDuty, ref double fOffDuty)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_pwm_onoff_duty", Key(PwmNo), out v);
            if (v != null) { fOnDuty = (double)v[0]; fOffDuty = (double)v[1]; }
            return result;
        }

        public static short dmc_set_pwm_output(ushort CardNo, ushort pwm_no, double fDuty, double fFre)
        {
            return Put(CardNo, "dmc_get_pwm_output", Key(pwm_no), fDuty, fFre);
        }

        public static short dmc_get_pwm_output(ushort CardNo, ushort pwm_no, ref double fDuty, ref double fFre)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_pwm_output", Key(pwm_no), out v);
            if (v != null) { fDuty = (double)v[0]; fFre = (double)v[1]; }
            return result;
        }

        public static short dmc_set_s_profile(ushort CardNo, ushort Axis, ushort SprofileMode, double para)
        {
            return Put(CardNo, "dmc_get_s_profile", Key(Axis, SprofileMode), para);
        }

        public static short dmc_get_s_profile(ushort CardNo, ushort Axis, ushort SprofileMode, ref double para)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_s_profile", Key(Axis, SprofileMode), out v);
            if (v != null) { para = (double)v[0]; }
            return result;
        }

        public static short dmc_set_safety_param(ushort CardNo, ushort axis, ushort enable, int pos)
        {
            return Put(CardNo, "dmc_get_safety_param", Key(axis), enable, pos);
        }

        public static short dmc_get_safety_param(ushort CardNo, ushort axis, ref ushort enable, ref int pos)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_safety_param", Key(axis), out v);
            if (v != null) { enable = (ushort)v[0]; pos = (int)v[1]; }
            return result;
        }

        public static short dmc_set_sd_mode(ushort CardNo, ushort Axis, ushort SD_logic, ushort SD_mode)
        {
            return Put(CardNo, "dmc_get_sd_mode", Key(Axis), SD_logic, SD_mode);
        }

        public static short dmc_get_sd_mode(ushort CardNo, ushort Axis, ref ushort SD_logic, ref ushort SD_mode)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_sd_mode", Key(Axis), out v);
            if (v != null) { SD_logic = (ushort)v[0]; SD_mode = (ushort)v[1]; }
            return result;
        }

        public static short dmc_set_softlimit(ushort CardNo, ushort Axis, ushort enableP, ushort source_encP, ushort stop_decP, int N_limit, int P_limit)
        {
            return Put(CardNo, "dmc_get_softlimit", Key(Axis), enableP, source_encP, stop_decP, N_limit, P_limit);
        }

        public static short dmc_get_softlimit(ushort CardNo, ushort Axis, ref ushort enableP, ref ushort source_encP, ref ushort stop_decP, ref int N_limit, ref int P_limit)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_softlimit", Key(Axis), out v);
            if (v != null) { enableP = (ushort)v[0]; source_encP = (ushort)v[1]; stop_decP = (ushort)v[2]; N_limit = (int)v[3]; P_limit = (int)v[4]; }
            return result;
        }

        public static short dmc_set_trace(ushort CardNo, ushort axis, ushort enable)
        {
            return Put(CardNo, "dmc_get_trace", Key(axis), enable);
        }

        public static short dmc_get_trace(ushort CardNo, ushort axis, ref ushort enable)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_trace", Key(axis), out v);
            if (v != null) { enable = (ushort)v[0]; }
            return result;
        }

        public static short dmc_set_vector_profile_multicoor(ushort CardNo, ushort Crd, double Min_Vel, double Max_Vel, double Tacc, double Tdec, double Stop_Vel)
        {
            return Put(CardNo, "dmc_get_vector_profile_multicoor", Key(Crd), Min_Vel, Max_Vel, Tacc, Tdec, Stop_Vel);
        }

        public static short dmc_get_vector_profile_multicoor(ushort CardNo, ushort Crd, ref double Min_Vel, ref double Max_Vel, ref double Tacc, ref double Tdec, ref double Stop_Vel)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_vector_profile_multicoor", Key(Crd), out v);
            if (v != null) { Min_Vel = (double)v[0]; Max_Vel = (double)v[1]; Tacc = (double)v[2]; Tdec = (double)v[3]; Stop_Vel = (double)v[4]; }
            return result;
        }

        public static short dmc_set_vector_s_profile(ushort CardNo, ushort Crd, ushort SprofileMode, double para)
        {
            return Put(CardNo, "dmc_get_vector_s_profile", Key(Crd, SprofileMode), para);
        }

        public static short dmc_get_vector_s_profile(ushort CardNo, ushort Crd, ushort SprofileMode, ref double para)
        {
            object[] v;
            short result = Take(CardNo, "dmc_get_vector_s_profile", Key(Crd, SprofileMode), out v);
            if (v != null) { para = (double)v[0]; }
            return result;
        }

        public static short dmc_hcmp_2d_set_enable(ushort CardNo, ushort cmp, ushort enable)
        {
            return Put(CardNo, "dmc_hcmp_2d_get_enable", Key(cmp), enable);
        }

        public static short dmc_hcmp_2d_get_enable(ushort CardNo, ushort cmp, ref ushort penable)
        {
            object[] v;
            short result = Take(CardNo, "dmc_hcmp_2d_get_enable", Key(cmp), out v);
            if (v != null) { penable = (ushort)v[0]; }
            return result;
        }

        public static short dmc_hcmp_2d_set_pwmoutput(ushort CardNo, ushort cmp, ushort enable, double duty, double freq, ushort num)
        {
            return Put(CardNo, "dmc_hcmp_2d_get_pwmoutput", Key(cmp), enable, duty, freq, num);
        }

        public static short dmc_hcmp_2d_get_pwmoutput(ushort CardNo, ushort cmp, ref ushort penable, ref double duty, ref double freq, ref ushort pnum)
        {
            object[] v;
            short result = Take(CardNo, "dmc_hcmp_2d_get_pwmoutput", Key(cmp), out v);
            if (v != null) { penable = (ushort)v[0]; duty = (double)v[1]; freq = (double)v[2]; pnum = (ushort)v[3]; }
            return result;
        }

        public static short dmc_hcmp_set_config(ushort CardNo, ushort hcmp, ushort axis, ushort cmp_source, ushort cmp_logic, int time)
        {
            return Put(CardNo, "dmc_hcmp_get_config", Key(hcmp), axis, cmp_source, cmp_logic, time);
        }

        public static short dmc_hcmp_get_config(ushort CardNo, ushort hcmp, ref ushort axis, ref ushort cmp_source, ref ushort cmp_logic, ref int time)
        {
            object[] v;
            short result = Take(CardNo, "dmc_hcmp_get_config", Key(hcmp), out v);
            if (v != null) { axis = (ushort)v[0]; cmp_source = (ushort)v[1]; cmp_logic = (ushort)v[2]; time = (int)v[3]; }
            return result;
        }

        public static short dmc_hcmp_set_liner(ushort CardNo, ushort hcmp, int Increment, int Count)
        {
            return Put(CardNo, "dmc_hcmp_get_liner", Key(hcmp), Increment, Count);
        }

        public static short dmc_hcmp_get_liner(ushort CardNo, ushort hcmp, ref int Increment, ref int Count)
        {
            object[] v;
            short result = Take(CardNo, "dmc_hcmp_get_liner", Key(hcmp), out v);
            if (v != null) { Increment = (int)v[0]; Count = (int)v[1]; }
            return result;
        }

        public static short dmc_hcmp_set_mode(ushort CardNo, ushort hcmp, ushort cmp_enable)
        {
            return Put(CardNo, "dmc_hcmp_get_mode", Key(hcmp), cmp_enable);
        }

        public static short dmc_hcmp_get_mode(ushort CardNo, ushort hcmp, ref ushort cmp_enable)
        {
            object[] v;
            short result = Take(CardNo, "dmc_hcmp_get_mode", Key(hcmp), out v);
            if (v != null) { cmp_enable = (ushort)v[0]; }
            return result;
        }

        public static short dmc_ltc_set_mode(ushort CardNo, ushort ltc, ushort mode, ushort logic, double filter)
        {
            return Put(CardNo, "dmc_ltc_get_mode", Key(ltc), mode, logic, filter);
        }

        public static short dmc_ltc_get_mode(ushort CardNo, ushort ltc, ref ushort PMode, ref ushort PLogic, ref double filter)
        {
            object[] v;
            short result = Take(CardNo, "dmc_ltc_get_mode", Key(ltc), out v);
            if (v != null) { PMode = (ushort)v[0]; PLogic = (ushort)v[1]; filter = (double)v[2]; }
            return result;
        }

        public static short dmc_ltc_set_source(ushort CardNo, ushort ltc, ushort axis, ushort source)
        {
            return Put(CardNo, "dmc_ltc_get_source", Key(ltc, axis), source);
        }

        public static short dmc_ltc_get_source(ushort CardNo, ushort ltc, ushort axis, ref ushort PSource)
        {
            object[] v;
            short result = Take(CardNo, "dmc_ltc_get_source", Key(ltc, axis), out v);
            if (v != null) { PSource = (ushort)v[0]; }
            return result;
        }

        public static short dmc_softltc_set_mode(ushort CardNo, ushort ltc, ushort enable, ushort mode, ushort ioin, ushort logic, double filter)
        {
            return Put(CardNo, "dmc_softltc_get_mode", Key(ltc), enable, mode, ioin, logic, filter);
        }

        public static short dmc_softltc_get_mode(ushort CardNo, ushort ltc, ref ushort Penable, ref ushort PMode, ref ushort Pioin, ref ushort PLogic, ref double filter)
        {
            object[] v;
            short result = Take(CardNo, "dmc_softltc_get_mode", Key(ltc), out v);
            if (v != null) { Penable = (ushort)v[0]; PMode = (ushort)v[1]; Pioin = (ushort)v[2]; PLogic = (ushort)v[3]; filter = (double)v[4]; }
            return result;
        }

        public static short dmc_softltc_set_source(ushort CardNo, ushort ltc, ushort axis, ushort source)
        {
            return Put(CardNo, "dmc_softltc_get_source", Key(ltc, axis), source);
        }

        public static short dmc_softltc_get_source(ushort CardNo, ushort ltc, ushort axis, ref ushort PSource)
        {
            object[] v;
            short result = Take(CardNo, "dmc_softltc_get_source", Key(ltc, axis), out v);
            if (v != null) { PSource = (ushort)v[0]; }
            return result;
        }

        public static short nmc_set_cmdcycletime(ushort CardNo, ushort port, uint cmdtime)
        {
            return Put(CardNo, "nmc_get_cmdcycletime", Key(port), cmdtime);
        }

        public static short nmc_get_cmdcycletime(ushort CardNo, ushort port, ref uint cmdtime)
        {
            object[] v;
            short result = Take(CardNo, "nmc_get_cmdcycletime", Key(port), out v);
            if (v != null) { cmdtime = (uint)v[0]; }
            return result;
        }

        public static short nmc_set_controller_workmode(ushort CardNo, ushort mode)
        {
            return Put(CardNo, "nmc_get_controller_workmode", Key(), mode);
        }

        public static short nmc_get_controller_workmode(ushort CardNo, ref ushort mode)
        {
            object[] v;
            short result = Take(CardNo, "nmc_get_controller_workmode", Key(), out v);
            if (v != null) { mode = (ushort)v[0]; }
            return result;
        }

        public static short nmc_set_da_output(ushort CardNo, ushort nodeid, ushort channel, double value)
        {
            return Put(CardNo, "nmc_get_da_output", Key(nodeid, channel), value);
        }

        public static short nmc_get_da_output(ushort CardNo, ushort nodeid, ushort channel, ref double value)
        {
            object[] v;
            short result = Take(CardNo, "nmc_get_da_output", Key(nodeid, channel), out v);
            if (v != null) { value = (double)v[0]; }
            return result;
        }

        public static short nmc_set_home_profile(ushort CardNo, ushort axis, ushort home_mode, double low_vel, double high_vel, double tacc, double tdec, double offsetpos)
        {
            return Put(CardNo, "nmc_get_home_profile", Key(axis), home_mode, low_vel, high_vel, tacc, tdec, offsetpos);
        }

        public static short nmc_get_home_profile(ushort CardNo, ushort axis, ref ushort home_mode, ref double low_vel, ref double high_vel, ref double tacc, ref double tdec, ref double offsetpos)
        {
            object[] v;
            short result = Take(CardNo, "nmc_get_home_profile", Key(axis), out v);
            if (v != null) { home_mode = (ushort)v[0]; low_vel = (double)v[1]; high_vel = (double)v[2]; tacc = (double)v[3]; tdec = (double)v[4]; offsetpos = (double)v[5]; }
            return result;
        }

        // A slave object keeps one value, whatever bit width it is written or read with; a node
        // that is not on the bus gives an error.
        public static short nmc_set_node_od(ushort CardNo, ushort port, ushort nodeid, ushort index, ushort subindex, ushort datasize, int value)
        {
            return OnCard(CardNo, card =>
            {
                if (NodeOf(card, nodeid) == null) return ERR;
                card.Params["nmc_get_node_od#" + Key(port, nodeid, index, subindex)] = new object[] { value };
                return OK;
            });
        }

        public static short nmc_get_node_od(ushort CardNo, ushort port, ushort nodeid, ushort index, ushort subindex, ushort datasize, ref int value)
        {
            int v = 0;
            short result = OnCard(CardNo, card =>
            {
                if (NodeOf(card, nodeid) == null) return ERR;
                v = Param(card, "nmc_get_node_od", Key(port, nodeid, index, subindex), 0, 0);
                return OK;
            });
            if (result == OK) value = v;
            return result;
        }
    }
}
