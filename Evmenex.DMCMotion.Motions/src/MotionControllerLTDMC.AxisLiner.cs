/*
 * Translates the base-class axis and liner requests into calls on Client and turns each call's
 * bool outcome into a MotionControllerResult. Most axis methods pick a unit-based or a pulse-based
 * call by asking AxisFeature which position mode is supported. They try Unit before Pulse and
 * return NoSupport when neither is present; home profiles branch first on EtherCATFeature.Enabled.
 * Liner methods branch on LinerMode, sending Single to the multi-coordinate calls and other modes
 * to the continuous-list calls, and they update the shared fields IsLinerPause, IsLinerStop,
 * _LinerProfile and _LinerSpeedRatio. Raw codes read from the controller are mapped to enums here,
 * and several setters encode values so the matching getter maps them back. Some methods check
 * IsConnected and return NoConnect before touching Client; the others call Client straight away.
 */
using System;
using System.Linq;
using System.Text;
using DMC;
using Evmenex.DMCMotion.Util;
using System.Xml.Serialization;
using System.Timers;


namespace Evmenex.DMCMotion.Motions
{
    public partial class MotionControllerLTDMC : MotionControllerBase
    {
		#region Axis
		
		/// <summary>
		/// Fills the caller's profile in place. A failed speed read returns Error with the profile
		/// untouched; a failed S-curve read returns Error with the speeds already written but
		/// SCurve unchanged.
		/// </summary>
		public override MotionControllerResult GetMoveProfile(int axis, MotionControllerBase.AxisMoveProfile profile)
		{
			bool result = false;
			
			if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
			{
				double startSpeed =0;
				double speed =0;
				double acc =0;
				double dec =0;
				double endSpeed =0;
				// Unit is checked first, so an axis that supports both modes always uses the unit
				// call and never reaches the pulse branch.
				result = Client.GetProfileUnit((ushort)axis, ref startSpeed, ref speed, ref acc, ref dec, ref endSpeed);
				if(result == false)
				{
					return MotionControllerResult.Error;
				}
				profile.StartSpeed = startSpeed;
				profile.Speed = speed;
				profile.EndSpeed = endSpeed;
				profile.Acc = acc;
				profile.Dec = dec;
			}
			else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
			{
				double startSpeed =0;
				double speed =0;
				double acc =0;
				double dec =0;
				double endSpeed =0;
				result = Client.GetProfile((ushort)axis, ref startSpeed, ref speed, ref acc, ref dec, ref endSpeed);
				if (result == false)
				{
					return MotionControllerResult.Error;
				}
				profile.StartSpeed = startSpeed;
				profile.Speed = speed;
				profile.EndSpeed = endSpeed;
				profile.Acc = acc;
				profile.Dec = dec;
			}
			else
			{
				return MotionControllerResult.NoSupport;
			}

			// The S-curve is read by the same call in both position modes, and only after the
			// speed profile was read successfully.
			double sc = 0;
			result = Client.GetSProfile((ushort)axis,ref sc);
			if (result == false)
			{
				return MotionControllerResult.Error;
			}
			profile.SCurve = sc;
			return MotionControllerResult.Success;
		}

		/// <summary>
		/// Writes speeds first and the S-curve second; if the S-curve write fails, the speeds are
		/// already applied and Error is returned.
		/// </summary>
		public override MotionControllerResult SetMoveProfile(int axis, MotionControllerBase.AxisMoveProfile profile)
		{
			bool result=false;

			if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
			{
				result = Client.SetProfileUnit((ushort)axis, profile.StartSpeed, profile.Speed, profile.Acc, profile.Dec, profile.EndSpeed);
				if (result == false)
				{
					return MotionControllerResult.Error;
				}
			}
			else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
			{
				result = Client.SetProfile((ushort)axis, profile.StartSpeed, profile.Speed, profile.Acc, profile.Dec, profile.EndSpeed);
				if (result == false)
				{
					return MotionControllerResult.Error;
				}
			}
			else
			{
				return MotionControllerResult.NoSupport;
			}

			result = Client.SetSProfile((ushort)axis, profile.SCurve);
			if (result == false)
			{
				return MotionControllerResult.Error;
			}

			return MotionControllerResult.Success;
		}

		/// <summary>
		/// There are two distinct paths. With EtherCAT enabled, one NMC call supplies mode, speeds
		/// and the home position set value. Otherwise speeds, S-curve and home mode come from three
		/// separate calls, and any failed call ends the method with Error.
		/// </summary>
		public override MotionControllerResult GetHomeProfile(int axis, MotionControllerBase.AxisHomeProfile profile)
		{
			bool result = false;

			if (EtherCATFeature.Enabled)
			{
				ushort homemode=0;
				double startSpeed =0;
				double speed =0;
				double acc =0;
				double dec =0;
				double setPos =0;
				result = Client.NMCGetHomeProfile((ushort)axis, ref homemode,ref startSpeed, ref speed, ref acc, ref dec, ref setPos);
				if (result == false)
				{
					return MotionControllerResult.Error;
				}

				// Inside this branch the nested EtherCAT check is always true, so the raw code is
				// stored in HomeModeInput.
				if (EtherCATFeature.Enabled)
				{
					profile.HomeModeInput = homemode;
				}
				else
				{
					profile.HomeMode = HomeModeFromInt(homemode);
				}
				profile.StartSpeed = startSpeed;
				profile.Speed = speed;
				profile.Acc = acc;
				profile.Dec = dec;
				profile.SetHomePos = setPos;

			}
			else
			{
				if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
				{
					double startSpeed = 0;
					double speed = 0;
					double acc = 0;
					double dec = 0;
					double endSpeed = 0;
					// The unit home call returns no end speed, so endSpeed stays 0 and EndSpeed is
					// written as 0.
					result = Client.GetHomeProfileUnit((ushort)axis, ref startSpeed, ref speed, ref acc, ref dec);
					if (result == false)
					{
						return MotionControllerResult.Error;
					}
					profile.StartSpeed = startSpeed;
					profile.Speed = speed;
					profile.EndSpeed = endSpeed;
					profile.Acc = acc;
					profile.Dec = dec;
				}
				else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
				{
					double startSpeed = 0;
					double speed = 0;
					double acc = 0;
					double dec = 0;
					double endSpeed = 0;
					// In pulse mode the home speeds are read with GetProfile, the same call
					// GetMoveProfile uses for the axis.
					result = Client.GetProfile((ushort)axis, ref startSpeed, ref speed, ref acc, ref dec, ref endSpeed);
					if (result == false)
					{
						return MotionControllerResult.Error;
					}
					profile.StartSpeed = startSpeed;
					profile.Speed = speed;
					profile.EndSpeed = endSpeed;
					profile.Acc = acc;
					profile.Dec = dec;
				}
				else
				{
					return MotionControllerResult.NoSupport;
				}

				double sc = 0;
				result = Client.GetSProfile((ushort)axis, ref sc);
				if (result == false)
				{
					return MotionControllerResult.Error;
				}
				profile.SCurve = sc;

				bool mode = false;
				double speedMode = 0;
				ushort homemode=0;
				bool capturePosMode=false;
				// mode is copied to HomeDir as is. speedMode 0 maps to LowSpeed and any other
				// value to HighSpeed. capturePosMode false maps to a Cmd latch source and true to
				// Encoder.
				result = Client.GetHomeMode((ushort)axis, ref mode, ref speedMode, ref homemode, ref capturePosMode);
				if (result == false)
				{
					return MotionControllerResult.Error;
				}
				profile.HomeDir = mode;
				profile.HomeSpeedMode = speedMode == 0 ? HomeSpeedModes.LowSpeed : HomeSpeedModes.HighSpeed;
				if (EtherCATFeature.Enabled)
				{
					profile.HomeModeInput = homemode;
				}
				else
				{
					profile.HomeMode = HomeModeFromInt(homemode);
				}
				if (!capturePosMode) profile.LatchSource = PositionSources.Cmd;
				else if (capturePosMode == true) profile.LatchSource = PositionSources.Encoder;
				
			}
			return MotionControllerResult.Success;
		}

		/// <summary>
		/// Mirrors GetHomeProfile. The EtherCAT path writes everything in one NMC call. The other
		/// path writes speeds, S-curve and home mode in that order, stopping at the first failure
		/// with earlier writes already applied.
		/// </summary>
		public override MotionControllerResult SetHomeProfile(int axis, MotionControllerBase.AxisHomeProfile profile)
		{
			bool result = false;

			if (EtherCATFeature.Enabled)
			{
				ushort mode = 0;
				if (EtherCATFeature.Enabled)
				{
					mode = (ushort)profile.HomeModeInput;
				}
				else
				{
					mode = (ushort)HomeModeToInt(profile.HomeMode);
				}
				result = Client.NMCSetHomeProfile((ushort)axis, mode, profile.StartSpeed, profile.Speed, profile.Acc, profile.Dec, profile.SetHomePos);
				if (result == false)
				{
					return MotionControllerResult.Error;
				}
			}
			else
			{
				if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
				{
					result = Client.SetHomeProfileUnit((ushort)axis, profile.StartSpeed, profile.Speed, profile.Acc, profile.Dec);
					if (result == false)
					{
						return MotionControllerResult.Error;
					}
				}
				else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
				{
					// Pulse-mode home speeds go through SetProfile, the same call SetMoveProfile
					// uses, and include EndSpeed even though the unit home call takes none.
					result = Client.SetProfile((ushort)axis, profile.StartSpeed, profile.Speed, profile.Acc, profile.Dec,profile.EndSpeed);
					if (result == false)
					{
						return MotionControllerResult.Error;
					}
				}
				else
				{
					return MotionControllerResult.NoSupport;
				}
				
				result = Client.SetSProfile((ushort)axis, profile.SCurve);
				if (result == false)
				{
					return MotionControllerResult.Error;
				}

				
				ushort mode = 0;
				if(EtherCATFeature.Enabled)
				{
					mode = (ushort)profile.HomeModeInput;
				}
				else
				{
					mode = (ushort)HomeModeToInt(profile.HomeMode);
				}

				// HighSpeed is sent as 1 and every other speed mode as 0; the last argument is
				// true only for an Encoder latch source. GetHomeProfile reverses both: for
				// example, HighSpeed with Encoder is sent as 1 and true and read back as HighSpeed
				// and Encoder.
				result = Client.SetHomeMode((ushort)axis, profile.HomeDir, profile.HomeSpeedMode == HomeSpeedModes.HighSpeed ? 1 : 0, mode,    (profile.LatchSource== PositionSources.Encoder ? 1 : 0)  != 0);
				if (result == false)
				{
					return MotionControllerResult.Error;
				}
			}

			return MotionControllerResult.Success;
		}

		/// <summary>
		/// abs is sent as 1 for an absolute target and 0 for a relative one.
		/// </summary>
		public override MotionControllerResult PMove(int axis,double pos,bool abs)
		{
			bool result = false;
			if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
			{
				result = Client.PmoveUnit((ushort)axis, pos, (ushort)(abs?1:0));
			}
			else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
			{
				// The pulse call takes an integer, so the cast truncates toward zero: 12.7 becomes
				// 12 and -3.9 becomes -3.
				result = Client.Pmove((ushort)axis, (int)pos, (ushort)(abs ? 1 : 0));
			}
			else
			{
				return MotionControllerResult.NoSupport;
			}
			if (result)
			{
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}
		public override MotionControllerResult VMove(int axis, bool dir)
		{
			bool result = false;
			// dir true is sent as 1 and false as 0.
			result = Client.Vmove((ushort)axis, (ushort)(dir ? 1 : 0));
			if (result)
			{
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}
		public override MotionControllerResult HomeMove(int axis)
		{
			bool result = false;
			result = Client.HomeMove((ushort)axis);
			if (result)
			{
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult Stop(int axis, bool slow)
		{
			bool result = false;
			// slow maps to 0 and an immediate stop to 1, the same encoding LinerStop uses.
			result = Client.Stop((ushort)axis, (ushort)(slow?0:1));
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
		/// The return value only reports whether the query itself worked; the homing outcome goes
		/// into result. A status of 0 becomes HomeResult.Error and any nonzero status
		/// HomeResult.Success. When the query fails, result is left unchanged.
		/// </summary>
		public override MotionControllerResult GetHomeResult(int axis, ref HomeResult result)
		{
			bool r = false;
			ushort rs=0;
			r = Client.GetHomeResult((ushort)axis, ref rs);
			if (r)
			{
				if (rs == 0)
				{
					result = HomeResult.Error;
				}
				else
				{
					result = HomeResult.Success;
				}
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult IsMoving(int axis, ref bool ismoving)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			short value =0;
			// A CheckDone value of 0 is read as still moving; any nonzero value counts as stopped.
			result = Client.CheckDone((ushort)axis, ref value);
			if (result)
			{
				if (value == 0)
				{
					ismoving = true;
				}
				else
				{
					ismoving = false;
				}
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult GetAxisRunMode(int axis, ref AxisRunModes mode)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			ushort value = 0;
			result = Client.GetAxisRunMode((ushort)axis, ref value);
			if (result)
			{
				// Codes 0 to 14 map one-to-one onto AxisRunModes. Any other code leaves mode at
				// whatever the caller passed in, while still returning Success.
				switch (value)
				{
					case 0: mode = AxisRunModes.Idle; break;
					case 1: mode = AxisRunModes.PMove; break;
					case 2: mode = AxisRunModes.VMove; break;
					case 3: mode = AxisRunModes.HMove; break;
					case 4: mode = AxisRunModes.Handwheel; break;
					case 5: mode = AxisRunModes.Ptt_Pts; break;
					case 6: mode = AxisRunModes.Pvt_Pvts; break;
					case 7: mode = AxisRunModes.Gear; break;
					case 8: mode = AxisRunModes.Cam; break;
					case 9: mode = AxisRunModes.Line; break;
					case 10: mode = AxisRunModes.Continue; break;
					case 11: mode = AxisRunModes.Stoping; break;
					case 12: mode = AxisRunModes.Limit; break;
					case 13: mode = AxisRunModes.PP; break;
					case 14: mode = AxisRunModes.Gantry; break;
					default: break;
				}
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		/// <summary>
		/// speed and acc are passed through unchanged in both modes; only the Client call differs.
		/// </summary>
		public override MotionControllerResult ChangeMoveSpeed(int axis, double speed, double acc)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;

			if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
			{
				result = Client.ChangeSpeedUnit((ushort)axis, speed, acc);
			}
			else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
			{
				result = Client.ChangeSpeed((ushort)axis, speed, acc);
			}
			else
			{
				return MotionControllerResult.NoSupport;
			}
			if (result)
			{
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult ResetTargetPosition(int axis, double position)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
			{
				result = Client.ResetTargetPositionUnit((ushort)axis, position);
			}
			else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
			{
				// The position is truncated to whole pulses as in PMove, so 100.9 becomes 100.
				result = Client.ResetTargetPosition((ushort)axis, (int)position, 0);
			}
			else
			{
				return MotionControllerResult.NoSupport;
			}
			if (result)
			{
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult UpdateTargetPosition(int axis, double position)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
			{
				result = Client.UpdateTargetPositionUnit((ushort)axis, position);
			}
			else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
			{
				result = Client.UpdateTargetPosition((ushort)axis, (int)position,0);
			}
			else
			{
				return MotionControllerResult.NoSupport;
			}
			if (result)
			{
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult GetStopReason(int axis, ref int reason)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			result = Client.GetStopReason((ushort)axis, ref reason);
			if (result)
			{
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult ClearStopReason(int axis)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			result = Client.ClearStopReason((ushort)axis);
			if (result)
			{
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult GetEncoderPosition(int axis,ref double pos)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			
			if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
			{
				result = Client.GetEncoderUnit((ushort)axis, ref pos);
			}
			else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
			{
				// The pulse count is read as an int and widened to double. pos is assigned before
				// result is checked, so it is overwritten even when Error is returned.
				int value = 0;
				result = Client.GetEncoder((ushort)axis, ref value);
				pos = value;
			}
			else
			{
				return MotionControllerResult.NoSupport;
			}
			if (result)
			{				
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult SetEncoderPosition(int axis, double pos)
		{
				if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			
			if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
			{
				result = Client.SetEncoderUnit((ushort)axis, pos);
			}
			else if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
			{
				// As in the other pulse setters, the double is truncated to an int count.
				result = Client.SetEncoder((ushort)axis,(int)pos);
			}
			else
			{
				return MotionControllerResult.NoSupport;
			}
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
		/// Goes through GetExtraEncoder, numbered by enc rather than by axis, with raw int counts
		/// and no unit variant.
		/// </summary>
		public override MotionControllerResult GetEncoderPositionEx(int enc, ref int pos)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			result = Client.GetExtraEncoder((ushort)enc, ref pos);
			if (result)
			{
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult SetEncoderPositionEx(int enc, int pos)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			result = Client.SetExtraEncoder((ushort)enc, pos);
			if (result)
			{
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult GetEncoderModeEx(int enc, ref EncodeModes mode)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			int v0=0;
			int v1=0;
			// v0 decides between PulseDir and the A/B modes. v0 0 gives PulseDir; v0 1 with v1 1,
			// 2 or 4 gives ABx1, ABx2 or ABx4, and any other v1 falls back to ABx4. An unknown v0
			// leaves mode unchanged but still returns Success.
			result  = Client.GetExtraEncoderMode(enc, ref v0, ref v1);
			if (result)
			{
				switch(v0)
				{
					case 0:mode = EncodeModes.PulseDir;break;
					case 1:
					switch(v1)
					{
						case 1:mode = EncodeModes.ABx1;break;
						case 2:mode = EncodeModes.ABx2;break;
						case 4:mode = EncodeModes.ABx4;break;
						default:mode = EncodeModes.ABx4;break;
					}break;
					default:break;
				}
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
			
		}

		public override MotionControllerResult SetEncoderModeEx(int enc, EncodeModes mode)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result=false;
			int v0=0;
			int v1=0;
			// A mode not listed below leaves v0 and v1 at 0, which GetEncoderModeEx reads back as
			// PulseDir.
			switch(mode)
			{
				// The pairs are chosen so that GetEncoderModeEx decodes each A/B mode back to
				// itself. CW/CCW has no pair, so it is not sent.
				case EncodeModes.PulseDir: v0 = 0;v1 = 1;break;
				case EncodeModes.ABx1: v0 = 1;v1 = 1;break;
				case EncodeModes.ABx2: v0 = 1;v1 = 2;break;
				case EncodeModes.ABx4: v0 = 1;v1 = 4;break;
				case EncodeModes.CWCCW: return MotionControllerResult.NoSupport;
			}

			result = Client.SetExtraEncoderMode(enc,v0,v1);
			if(result)
			{
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}
		#endregion

		#region Liner

		/// <summary>
		/// IsLinerPause is cleared before the start call and stays cleared even if that call fails.
		/// No IsConnected check is made here.
		/// </summary>
		public override MotionControllerResult LinerStart(int liner)
		{
			bool result = false;
			if (IsLinerPause == true)
			{
				IsLinerPause = false;
			}
			result = Client.ContiStartList((ushort)liner);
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
		/// IsLinerPause is set before the controller call and stays set even if the call fails. In
		/// Single mode the motion is halted with StopMulticoor using 0, the value LinerStop sends
		/// for a slow stop; other modes pause the continuous list.
		/// </summary>
		public override MotionControllerResult LinerPause(int liner)
		{
			bool result = false;
			IsLinerPause = true;
			if (LinerMode == LinerModes.Single)
			{
				result = Client.StopMulticoor((ushort)liner,0);
			}
			else
			{
				result = Client.ContiPauseList((ushort)liner);
			}
			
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
		/// Marks the liner stopped and not paused before calling the controller, whatever the call
		/// returns. slow maps to 0 and immediate to 1 in both the Single and the list branch.
		/// </summary>
		public override MotionControllerResult LinerStop(int liner,bool slow)
		{
			bool result = false;
			IsLinerStop = true;
			IsLinerPause = false;
			if (LinerMode == LinerModes.Single)
			{
				result = Client.StopMulticoor((ushort)liner, (ushort)(slow ? 0 : 1));
			}
			else
			{
				result = Client.ContiStopList((ushort)liner, (ushort)(slow ? 0 : 1));
			}
			
			if (result)
			{					
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult LinerGetCurrentMark(int liner, ref int mark)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}

			bool result = false;
			// mark comes from the continuous-list query whatever LinerMode is set.
			result = Client.ContiReadCurrentMark((ushort)liner,ref mark);
			if (result)
			{					
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult LinerGetRemainBuffer(int liner, ref int count)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			// count is passed back exactly as ContiRemainSpace reports it.
			result = Client.ContiRemainSpace((ushort)liner, ref count);
			if (result)
			{
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult LinerGetBufferState(int liner, ref LinerBufferStates state)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			short ret=0;
			result = Client.ContiGetRunState((ushort)liner, ref ret);
			if (result)
			{
				// Codes 0 to 4 map to named states. Any other code is cast straight into
				// LinerBufferStates, so callers may receive a value that matches no named member.
				switch(ret)
				{
					case 0:state = LinerBufferStates.Running; break;
					case 1:state = LinerBufferStates.Pause; break;
					case 2:state = LinerBufferStates.Stop; break;
					case 3:state = LinerBufferStates.Unrun; break;
					case 4:state= LinerBufferStates.Idle; break;
					default:state = (LinerBufferStates)ret ; break;
				} 
				return MotionControllerResult.Success;	
			}
			else
			{
				return MotionControllerResult.Error;	
			}
		}
		
		public override MotionControllerResult LinerGetState(int liner, ref LinerStates state)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			short done = 0;
			// Single mode polls the multi-coordinate done flag, other modes the list done flag;
			// both write into the same short.
			if (LinerMode == LinerModes.Single)
			{
				result = Client.CheckDoneMulticoor((ushort)liner, ref done);
			}
			else
			{
				result = Client.ContiCheckDone((ushort)liner, ref done);
			}

			if (result)
			{					
				// done 0 becomes LinerStates value 2 and any nonzero done becomes value 1; these
				// are the enum's numeric values, not member names.
				state = (LinerStates)((done == 0) ? 2 : 1);
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		/// <summary>
		/// The ratio is stored in _LinerSpeedRatio only when the buffer state reads back as Idle.
		/// If that query fails or the buffer is in any other state, the field keeps its old value.
		/// The controller call is made in every case, so its result alone decides the return value.
		/// </summary>
		public override MotionControllerResult LinerChangeSpeedRatio(int liner, double ratio)
		{
			if (IsConnected == false)
			{
				return MotionControllerResult.NoConnect;
			}
			bool result = false;
			LinerBufferStates state = LinerBufferStates.Idle;
			MotionControllerResult mtrlt = MotionControllerResult.Error;
			mtrlt = LinerGetBufferState(liner,ref state);
			if (mtrlt == MotionControllerResult.Success)
			{
				if (state == LinerBufferStates.Idle)
				{
					_LinerSpeedRatio = ratio;
				}
			}
			result = Client.ContiChangeSpeedRatio((ushort)liner, ratio);
			if (result)
			{					
				return MotionControllerResult.Success;
			}
			else
			{
				return MotionControllerResult.Error;
			}
		}

		public override MotionControllerResult SetLinerProfile(int liner, MotionControllerBase.LinerProfile profile)
		{
			// _LinerProfile is replaced before any controller call, so it holds the new profile
			// even when the controller rejects it.
			_LinerProfile = profile;
			// result starts true, so a LinerMode that is neither Single nor Buffer makes no call
			// and returns Success.
			bool result=true;
			if (LinerMode == LinerModes.Single)
			{
				// Without Unit support this falls to the multi-coordinate call without checking
				// Pulse, so this path never returns NoSupport.
				if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
				{
					result = Client.SetVectorProfileUnit((ushort)liner, profile.StartSpeed, profile.Speed, profile.Acc, profile.Dec, profile.EndSpeed);
				}
				else
				{
					result = Client.SetVectorProfileMulticoor((ushort)liner, profile.StartSpeed, profile.Speed, profile.Acc, profile.Dec, profile.EndSpeed);
				}
				// The S-curve is sent only if the speed write succeeded, and only in Single mode;
				// Buffer mode writes the unit speed profile alone.
				if (result)
				{
					result = Client.SetVectorSProfile((ushort)liner,profile.SCurve);
				}

				
			}
			else if (LinerMode == LinerModes.Buffer)
			{
				result = Client.SetVectorProfileUnit((ushort)liner, profile.StartSpeed, profile.Speed, profile.Acc, profile.Dec, profile.EndSpeed);
			}
			
			return result ? MotionControllerResult.Success : MotionControllerResult.Error;
		}

		/// <summary>
		/// Fills the caller's profile in place and always returns Success: each failed read just
		/// skips its assignments, so scalar fields keep their previous values. Speeds come from the
		/// mode-specific call and the S-curve from a call made in every mode. Buffer mode adds arc
		/// limit, look-ahead, PWM and DA settings as the feature flags allow.
		/// </summary>
		public override MotionControllerResult GetLinerProfile(int liner, MotionControllerBase.LinerProfile profile)
		{
			bool result = false;
			double startspeed = 0;
			double speed = 0;
			double acc=0;
			double dec=0;
			double endspeed = 0;
			if (LinerMode == LinerModes.Single)
			{
				if (AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
				{
					result = Client.GetVectorProfileUnit((ushort)liner, ref startspeed,ref speed,ref acc,ref dec,ref endspeed);
					if (result )
					{
						profile.StartSpeed = startspeed;
						profile.Speed=speed;
						profile.EndSpeed = endspeed;
						profile.Acc = acc;
						profile.Dec = dec;
					}
				}
				else
				{
					result = Client.GetVectorProfileMulticoor((ushort)liner, ref startspeed, ref speed, ref acc, ref dec, ref endspeed);
					if (result)
					{
						profile.StartSpeed = startspeed;
						profile.Speed = speed;
						profile.EndSpeed = endspeed;
						profile.Acc = acc;
						profile.Dec = dec;
					}
				}
			}
			else if (LinerMode == LinerModes.Buffer)
			{
				result = Client.GetVectorProfileUnit((ushort)liner, ref startspeed, ref speed, ref acc, ref dec, ref endspeed);
				if (result)
				{
					profile.StartSpeed = startspeed;
					profile.Speed = speed;
					profile.EndSpeed = endspeed;
					profile.Acc = acc;
					profile.Dec = dec;
				}
			}

			double sc = 0;
			result = Client.GetVectorSProfile((ushort)liner, ref sc);
			if (result)
			{
				profile.SCurve = sc;
			}

			if (LinerMode == LinerModes.Buffer)
			{
				if (LinerFeature.LinerArcLimit)
				{
					ushort limitMode=0;
					double vs=0;
					double ramp=0;
					// Only the limit mode is kept, as a bool where 0 is false and any other value
					// true; vs and ramp are read but not stored.
					result = Client.GetArcLimit((ushort)liner, ref limitMode, ref vs, ref ramp);
					if (result)
					{
						profile.ArcLimit = limitMode == 0 ? false : true;
					}
				}

				if (LinerFeature.LinerBufferLookAhead)
				{
					ushort preMode=0;
					int preSegment=0;
					double preTolerance=0;
					double preAcc=0;
					// preMode is cast straight into MotionControllerLookAheadModes, so its numeric
					// codes must line up with the enum's values.
					result = Client.ContiGetLookaheadMode((ushort)liner, ref preMode, ref preSegment, ref preTolerance, ref preAcc);
					if (result)
					{
						profile.LookAheadMode = (MotionControllerLookAheadModes)preMode;
						profile.LookAheadSegments = preSegment;
						profile.LookAheadTolerance = preTolerance;
						profile.LookAheadAcc = preAcc;
					}
				}

				int n,i;
				if (PWMFeature.Enabled)
				{
					ushort pwmEnable=0;
					result = Client.GetPwmEnable(ref pwmEnable);
					if (result)
					{
						profile.PWMEnable = pwmEnable == 0 ? false : true;
					}
					// The PWM arrays are reallocated with PWMFeature.Num entries on every call,
					// replacing the arrays the profile held. A channel whose reads fail therefore
					// ends with 0 or the enum's zero value, not its old setting.
					n = PWMFeature.Num;
					profile.PWMOnDuty = new double[n];
					profile.PWMOffDuty = new double[n];
					profile.PWMFre = new double[n];
					profile.PWMFollowMode = new PWMFollowModes[n];
					profile.PWMFollowMaxVel = new double[n];
					profile.PWMFollowDuty = new double[n];
					profile.PWMFollowFre = new double[n];
					for (i = 0; i < (int)n;i++)
					{			
						double onDuty =0;
						double offDuty = 0;
						// Duty is read per PWM channel i without the liner number, while the
						// follow settings below are read for this liner and channel.
						result = Client.GetPwmOnoffDuty((ushort)i,ref onDuty, ref offDuty);
						if (result)
						{
							profile.PWMOnDuty[i] = onDuty;
							profile.PWMOffDuty[i] = offDuty;
						}
						double unInitDuty=0;
						double fre = 0;
						// Only the frequency is kept from this call; the duty it returns is
						// discarded.
						result = Client.GetPwmOutput((ushort)i, ref unInitDuty, ref fre);
						if (result)
						{
							profile.PWMFre[i] = fre;
						}
						ushort mode=0;
						double maxVel=0;
						double one=0;
						double two=0;
						result = Client.ContiGetPwmFollowSpeed((ushort)liner, (ushort)i, ref mode, ref maxVel, ref one, ref two);
						
						if(result)
						{
							profile.PWMFollowMode[i] = PWMFollowModeFromInt(mode);
							profile.PWMFollowMaxVel[i] = maxVel;
							// The two follow values swap roles by mode: for FollowDuty, one is the
							// duty and two the frequency; for FollowFre it is the reverse. Any
							// other mode stores neither, leaving both entries at 0 from the new
							// arrays.
							switch(profile.PWMFollowMode[i])
							{
								case PWMFollowModes.FollowDuty:
								profile.PWMFollowDuty[i] = one;
								profile.PWMFollowFre[i] = two;
								break;
								case PWMFollowModes.FollowFre:
								profile.PWMFollowDuty[i] = two;
								profile.PWMFollowFre[i] = one;
								break;
							}
						}
					}
				}
				if (LinerFeature.LinerBufferActionsHas(LinerActions.DA))
				{
					// The encoder-follow flags are sized by AxisFeature.AxisNum, one per axis,
					// while the DA speed-follow arrays below use DAFeature.Num.
					n = AxisFeature.AxisNum;
					profile.DAEncoderEnabled = new bool[n];
					bool en = false;
					for (i = 0; i < (int)n; i++)
					{
						// en is declared once outside the loop, and each entry receives the value
						// en holds after that axis's call; the call's return value is not checked.
						Client.GetEncoderDAFollowEnable(i, ref en);
						profile.DAEncoderEnabled[i] = en;
					}

					n = DAFeature.Num;
					profile.DAMaxVel = new double[n];
					profile.DAMaxValue = new double[n];
					profile.DAAccOffset = new double[n];
					profile.DADecOffset = new double[n];
					profile.DAAccDist = new double[n];
					profile.DADecDist = new double[n];
					// These locals are declared once for the loop and not reset between channels;
					// each array entry copies what they hold after that channel's call.
					double maxVel=0;
					double maxValue=0;
					double accOffset=0;
					double decOffset=0;
					double accDist=0;
					double decDict=0;
					for (i = 0; i < (int)n; i++)
					{
						Client.ContiGetDAFollowSpeed((ushort)liner, (ushort)i,
							ref maxVel,
							ref maxValue,
							ref accOffset,
							ref decOffset,
							ref accDist,
							ref decDict
						);
						profile.DAMaxVel[i] = maxVel;
						profile.DAMaxValue[i] = maxValue;
						profile.DAAccOffset[i] = accOffset;
						profile.DADecOffset[i] = decOffset;
						profile.DAAccDist[i] = accDist;
						profile.DADecDist[i] = decDict;
					}
				}
			}

			// Success is returned whatever the individual reads produced.
			return MotionControllerResult.Success;
		}

		#endregion
		
	}
}
