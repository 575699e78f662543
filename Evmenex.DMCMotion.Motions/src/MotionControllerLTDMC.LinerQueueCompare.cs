/*
 * Drives continuous multi-axis interpolation on the LTDMC controller, and also wraps its gear
 * coupling, position compare and high-speed compare calls. LinerBegin resets the state flags and
 * clears Liners. In Buffer mode it also opens and configures the controller's list and starts it.
 * It then hands LinerHander to a pool thread. LinerHander feeds each queued item to LinerAddData
 * when the controller can take one. LinerAddData turns each item into the matching Client call.
 * LinerEnd then blocks until the queue is drained and the motion finishes. The compare and gear
 * methods are thin one-call mappings of bools and enums to the integer flags Client expects.
 */
using Evmenex.DMCMotion.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// LTDMC数控系统
    /// </summary>
    public partial class MotionControllerLTDMC : MotionControllerBase
    {
        /// <summary>
        /// 连续插补
        /// </summary>
        public override MotionControllerResult LinerBegin(int liner, int[] axises)
        {
            // Holds the result of the latest Client call in Buffer mode. Each setting call
            // overwrites it, and only ContiOpenList and ContiStartList end the method early.
            bool result = false;

            // A second call while a run is active is refused here, so LinerEnd or a failed start
            // must clear IsLinerBegin before the next run can begin.
            if (IsLinerBegin)
            {
                this.OutputErrorMessage("连续插补已进行.");
                return MotionControllerResult.Error;
            }

            // These flags are shared with LinerHander on the pool thread and with LinerEnd. End
            // and stop start false so the handler keeps looping, and _LastDataSend is false until
            // the handler has sent the final item.
            this.IsLinerBegin = true;
            this.IsLinerEnd = false;
            this.IsLinerRunning = true;
            this.IsLinerStop = false;
            this.IsLinerPause = false;
            this._LastDataSend = false;

            // Items queued for a previous run are discarded, so only items added after this call
            // are sent.
            this.Liners.Clear();

            // Single mode skips all controller-side list setup and goes straight to starting the
            // worker. Single mode sends each item as an immediate move rather than into a list.
            if (this.LinerMode == LinerModes.Buffer)
            {
                int i;

                // The controller API takes axis numbers as ushort, so each int is narrowed here; a
                // value above 65535 keeps only its low 16 bits.
                ushort[] _axis = new ushort[axises.Length];
                for (i = 0; i < _axis.Length; i++)
                {
                    _axis[i] = (ushort)axises[i];
                }

                //插补前瞻
                LinerProfile profile = this._LinerProfile;
                // A null _LinerProfile skips look-ahead and all of the profile settings below,
                // leaving the controller with whatever it already had.
                if (profile != null)
                {
                    if (this.LinerFeature.LinerBufferLookAhead)
                    {
                        // Look-ahead is configured before ContiOpenList, while every other profile
                        // setting is applied after the list is opened.
                        result = this.Client.ContiSetLookaheadMode((ushort)liner,
                            (ushort)profile.LookAheadMode,
                            (ushort)profile.LookAheadSegments,
                            profile.LookAheadTolerance,
                            profile.LookAheadAcc);
                    }
                }

                //初始化坐标系
                result = this.Client.ContiOpenList((ushort)liner, (ushort)_axis.Length, _axis);
                // The flags are rolled back on failure so IsLinerBegin does not block the next
                // LinerBegin call. No worker thread is started on this path.
                if (!result)
                {
                    this.IsLinerBegin = false;
                    this.IsLinerRunning = false;
                    return MotionControllerResult.Error;
                }

                //参数配置
                if (profile != null)
                {
                    //SCurve
                    result = this.Client.SetVectorSProfile((ushort)liner, (ushort)profile.SCurve);
                    if (!result)
                    {
                    }

                    //Blend
                    if (this.LinerMode == LinerModes.Buffer)
                    {
                        if (this.LinerFeature.LinerBufferBlend)
                        {
                            // Blend is sent as 1 or 0 and only when the feature set reports buffer
                            // blending.
                            result = this.Client.ContiSetBlend((ushort)liner, (ushort)(profile.BlendEnabled ? 1 : 0));
                        }
                    }

                    //ARC
                    if (this.LinerMode == LinerModes.Buffer)
                    {
                        if (this.LinerFeature.LinerArcLimit)
                        {
                            // The two trailing zeros are passed as fixed arguments; only the
                            // on/off flag comes from the profile.
                            result = this.Client.SetArcLimit((ushort)liner, (ushort)(profile.ArcLimit ? 1 : 0), 0, 0);
                        }
                    }

                    //PWM
                    if (this.LinerMode == LinerModes.Buffer)
                    {
                        if (this.PWMFeature.Enabled)
                        {
                            // The PWM arrays in the profile are indexed from 0 to PWMFeature.Num -
                            // 1, so each must hold at least Num entries or the loop throws
                            // IndexOutOfRangeException.
                            result = this.Client.SetPwmEnable((ushort)(profile.PWMEnable ? 1 : 0));
                            int num = PWMFeature.Num;
                            for (i = 0; i < num; i++)
                            {
                                // Every channel gets its on/off duty, then a list output setting
                                // with a fixed 0 argument and the channel's frequency, then its
                                // follow-speed setting, in that order.
                                result = this.Client.SetPwmOnoffDuty((ushort)i, profile.PWMOnDuty[i], profile.PWMOffDuty[i]);
                                result = this.Client.ContiSetPwmOutput((ushort)liner,
                                    (ushort)i,
                                    0,
                                    profile.PWMFre[i]);
                                // cur and max start at 0, so a follow mode other than the two
                                // cases below sends 0 for both.
                                double cur = 0;
                                double max = 0;
                                // The two modes swap which profile array feeds cur and max. For
                                // example, FollowDuty with duty 30 and frequency 1000 sends cur 30
                                // and max 1000, while FollowFre sends cur 1000 and max 30.
                                switch (profile.PWMFollowMode[i])
                                {
                                    case PWMFollowModes.FollowDuty:
                                        cur = profile.PWMFollowDuty[i];
                                        max = profile.PWMFollowFre[i];
                                        break;
                                    case PWMFollowModes.FollowFre:
                                        cur = profile.PWMFollowFre[i];
                                        max = profile.PWMFollowDuty[i];
                                        break;
                                }
                                // The follow mode is converted by PWMFollowModeToInt rather than a
                                // cast, so the controller code may differ from the enum value.
                                result = this.Client.ContiSetPwmFollowSpeed((ushort)liner,
                                    (ushort)i,
                                    (ushort)PWMFollowModeToInt(profile.PWMFollowMode[i]),
                                    profile.PWMFollowMaxVel[i],
                                    cur,
                                    max);

                            }
                        }
                    }

                    //DA
                    if (this.LinerMode == LinerModes.Buffer)
                    {
                        if (LinerFeature.LinerBufferActionsHas(LinerActions.DA))
                        {
                            // The encoder DA follow flags are optional. A null array skips them,
                            // and otherwise one call is made for each entry, using the entry's
                            // index as the channel.
                            if (profile.DAEncoderEnabled != null)
                            {
                                for (i = 0; i < profile.DAEncoderEnabled.Length; i++)
                                {
                                    this.Client.SetEncoderDAFollowEnable(i, profile.DAEncoderEnabled[i]);
                                }
                            }

                            // Like the PWM block, every DA array in the profile is indexed up to
                            // DAFeature.Num - 1 and must be at least that long. The results of
                            // these DA calls are not captured.
                            int num = DAFeature.Num;
                            for (i = 0; i < num; i++)
                            {
                                this.Client.ContiSetDAFollowSpeed((ushort)liner,
                                    (ushort)i,
                                    profile.DAMaxVel[i],
                                    profile.DAMaxValue[i],
                                    profile.DAAccOffset[i],
                                    profile.DADecOffset[i],
                                    profile.DAAccDist[i],
                                    profile.DADecDist[i]);
                            }
                        }
                    }
                }

                // The stored speed ratio is applied to the list before it starts. Its result is
                // overwritten by the start call.
                result = this.Client.ContiChangeSpeedRatio((ushort)liner, this._LinerSpeedRatio); 

                //开始
                result = this.Client.ContiStartList((ushort)liner);
                if(!result)
                {
                    // The list opened above is closed again and the flags are rolled back, so a
                    // failed start leaves the controller and this object ready for a fresh
                    // LinerBegin.
                    this.Client.ContiCloseList((ushort)liner);
                    this.IsLinerBegin = false;
                    this.IsLinerRunning = false;
                    return MotionControllerResult.Error;
                }
            }

            // The feeding loop runs on a pool thread. This method returns as soon as it is queued,
            // while items added to Liners afterwards are picked up by that loop.
            ThreadPool.QueueUserWorkItem((WaitCallback)delegate(Object info)
            {
                this.LinerHander(liner);
            });

            // Success here only means the run was set up. Errors in individual items are reported
            // later by LinerAddData through OutputErrorMessage.
            return MotionControllerResult.Success;
        }

        /// <summary>
        /// 连续插补
        /// </summary>
        public override MotionControllerResult LinerEnd(int liner)
        {
            // Setting IsLinerEnd lets LinerHander, once Liners is empty, mark the last data as
            // sent and exit instead of waiting for more items.
            this.IsLinerEnd = true;

            //等数据插补完毕
            Thread.Sleep(10);
            // Polls every 10 ms with no timeout. It leaves only when the queue is empty and the
            // handler has flagged the last send, or when IsLinerStop is set elsewhere.
            while (true)
            {
                if (this.Liners.IsEnd && this._LastDataSend) break;
                if (this.IsLinerStop) break;
                Thread.Sleep(10);
            }
            // In Single mode the 100 ms pause comes before polling. The loop then repeats every 10
            // ms while CheckDoneMulticoor reports 0 and stops at the first nonzero value.
            if(this.LinerMode == LinerModes.Single)
            {
                Thread.Sleep(100);
                while (true)
                {
                    bool result = false;
                    short value = 0;
                    // The return value of CheckDoneMulticoor is not checked, so only the value
                    // written into value decides the wait.
                    this.Client.CheckDoneMulticoor((ushort)liner, ref value);
                    result = value == 0;
                    if (!result)
                    {
                        break;
                    }
                    Thread.Sleep(10);
                }
            }
            else if (this.LinerMode == LinerModes.Buffer)
            {
                // Closing the list marks the end of the buffered data. The loop then exits on the
                // first successful state read that is neither Running nor Pause, and retries after
                // 10 ms when the read fails.
                this.Client.ContiCloseList((ushort)liner);
                // stat starts as Running, but the loop only trusts it after LinerGetBufferState
                // returns Success.
                LinerBufferStates stat = LinerBufferStates.Running;
                MotionControllerResult result = MotionControllerResult.Error;
                while (true)
                {
                    result = this.LinerGetBufferState(liner, ref stat);
                    if (result == MotionControllerResult.Success)
                    {
                        if (stat == LinerBufferStates.Running ||
                                stat == LinerBufferStates.Pause)//运行，暂停
                        {
                            Thread.Sleep(10);
                        }
                        else
                        {
                            break;
                        }
                    }
                    else
                    {
                        Thread.Sleep(10);
                    }
                }
            }

            // Clearing these flags lets a later LinerBegin pass its "already running" check.
            // IsLinerEnd stays true until that next LinerBegin resets it.
            this.IsLinerRunning = false;
            this.IsLinerBegin = false;
            return MotionControllerResult.Success;
        }

        /// <summary>
        /// Runs on the pool thread started by LinerBegin and sends queued items one at a time.
        /// Before each send it waits until the controller can take another item, then honours pause
        /// and stop. It returns when stop is requested, or when the queue is empty after LinerEnd.
        /// </summary>
        private void LinerHander(int liner)
        {
            bool result = false;

            while (true)
            {
                // Stop is checked at the top of every pass and again after each wait, so a stop
                // request ends feeding without sending further items.
                if (this.IsLinerStop) return;

                // An empty queue is not treated as the end of the run unless LinerEnd or a stop
                // has been requested. Otherwise the loop sleeps 100 ms and checks again for newly
                // added items.
                if (this.Liners.IsEnd)
                {
                    if (this.IsLinerEnd || this.IsLinerStop)
                    {
                        // _LastDataSend is set before returning so the waiting loop in LinerEnd
                        // can see that nothing more will be sent.
                        this._LastDataSend = true;
                        return;
                    }
                    Thread.Sleep(100);
                    continue;
                }

                if (this.LinerMode == LinerModes.Single)
                {
                    // count is never changed in this branch, so the do-while only ends through one
                    // of its breaks, on stop or on a nonzero CheckDoneMulticoor value, polling
                    // every 10 ms.
                    int count = 0;
                    do
                    {
                        if (this.IsLinerStop) break;

                        bool loop = false;
                        short value = 0;
                        result = this.Client.CheckDoneMulticoor((ushort)liner, ref value);
                        loop = value == 0;
                        if (!loop)
                        {
                            break;
                        }
                        Thread.Sleep(10);
                    } while (count <= 0);

                    if (this.IsLinerStop) return;
                }
                else if (this.LinerMode == LinerModes.Buffer)
                {
                    // Here count receives the free space in the controller's list. The wait
                    // repeats every 10 ms while it is 0 or less.
                    int count = 0;
                    do
                    {
                        if (this.IsLinerStop) break;

                        result = this.Client.ContiRemainSpace((ushort)liner, ref count);
                        // A failed ContiRemainSpace read also ends the wait, and the item is sent
                        // next without a free-space figure.
                        if (!result)
                        {
                            break;
                        }
                        Thread.Sleep(10);
                    } while (count <= 0);

                    if (this.IsLinerStop) return;
                }

                //暂停
                while (this.IsLinerPause)
                {
                    // While paused the loop sleeps in 100 ms steps. Stop is not checked inside
                    // this loop, so a stop issued during a pause takes effect only once
                    // IsLinerPause is cleared.
                    Thread.Sleep(100);
                }

                if (this.IsLinerStop) return;

                // Taking the next item advances the queue. Its position, found by IndexOf, becomes
                // the mark sent to the controller and the row number in error messages.
                LinerItem item = this.Liners.GetNext();
                int mark = this.Liners.IndexOf(item);
                this.LinerAddData(liner, item, mark);

                // When the item just sent was the last one, this flags _LastDataSend at once.
                // LinerEnd can then proceed even though the loop keeps running until IsLinerEnd or
                // a stop is seen.
                if (this.Liners.IsEnd)
                {
                    this._LastDataSend = true;
                }
            }
        }

        /// <summary>
        /// Translates one queued item into the matching Client call for the current LinerMode. In
        /// Buffer mode it passes mark so the controller can tag the segment. A failed call is
        /// reported through OutputErrorMessage rather than thrown.
        /// </summary>
        private void LinerAddData(int liner, LinerItem lineritem, int mark)
        {
            bool result = false;
            // Set by the branches that have no Single-mode call; result then stays false, and the
            // unsupported-type message is chosen over the row-number message.
            bool isnotsupport = false;

            // Matching uses the exact runtime type, so an instance of a class derived from one of
            // these types falls through to the unknown-type branch.
            Type t = lineritem.GetType();
            if (t == typeof(LinerMove))
            {
                LinerMove item = lineritem as LinerMove;
                if (this.LinerMode == LinerModes.Single)
                {
                    isnotsupport = true;
                }
                else
                {
                    result = this.Client.ContiPmoveUnit((ushort)liner,
                        (ushort)item.Axis, item.Pos,
                        (ushort)(item.IsAbs ? 1 : 0),
                        (ushort)(item.IsBlock ? 0 : 1),
                        mark);
                }
            }
            else if (t == typeof(LinerLine))
            {
                LinerLine item = lineritem as LinerLine;
                // Every geometric item applies its own speed profile first, in both modes. A null
                // Profile keeps the current setting, and the return value of LinerSetProfile is
                // not checked.
                this.LinerSetProfile(liner, item.Profile);

                // ToAxisIndex converts the item's axes, and axis.Length is passed as the axis
                // count, so Pos must supply one value per axis.
                ushort[] axis = ToAxisIndex(item.Axis);
                double[] pos = item.Pos.ToArray();
                if (this.LinerMode == LinerModes.Single)
                {
                    // Unit positioning is preferred. Pulse is used only when Unit is not
                    // supported, and if neither is reported, result stays false and the row error
                    // is printed.
                    if (this.AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
                    {
                        result = this.Client.LineUnit((ushort)liner,
                            (ushort)axis.Length, axis, pos, (ushort)(item.IsAbs ? 1 : 0));
                    }
                    else if (this.AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
                    {
                        // Pulse mode casts each position to int, which truncates toward zero: 12.7
                        // becomes 12 and -3.9 becomes -3.
                        int[] pos2 = new int[pos.Length];
                        for (int j = 0; j < pos.Length; j++)
                        {
                            pos2[j] = (int)pos[j];
                        }
                        result = this.Client.LineMulticoor((ushort)liner,
                            (ushort)axis.Length, axis, pos2, (ushort)(item.IsAbs ? 1 : 0));
                    }
                }
                else if (this.LinerMode == LinerModes.Buffer)
                {
                    result = this.Client.ContiLineUnit((ushort)liner,
                        (ushort)axis.Length, axis, pos, (ushort)(item.IsAbs ? 1 : 0), mark);
                }
            }
            else if (t == typeof(LinerArcCenter))
            {
                LinerArcCenter item = lineritem as LinerArcCenter;
                this.LinerSetProfile(liner, item.Profile);

                ushort[] axis = ToAxisIndex(item.Axis);
                double[] pos = item.Pos.ToArray();
                double[] cen = item.Center.ToArray();
                int cir = item.Circle;
                if (this.LinerMode == LinerModes.Single)
                {
                    if (this.AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Unit))
                    {
                        result = this.Client.ArcMoveCenterUnit((ushort)liner,
                            (ushort)axis.Length, axis, pos, cen,
                            (ushort)(item.CCW ? 1 : 0), cir, (ushort)(item.IsAbs ? 1 : 0));
                    }
                    else if (this.AxisFeature.SupportPositionModeHas(MotionControllerPositionModes.Pulse))
                    {
                        // Both arrays are filled in one loop bounded by pos.Length, so Center must
                        // have at least as many entries as Pos.
                        int[] pos2 = new int[pos.Length];
                        int[] cen2 = new int[cen.Length];
                        for (int j = 0; j < pos.Length; j++)
                        {
                            pos2[j] = (int)pos[j];
                            cen2[j] = (int)cen[j];
                        }

                        // The pulse arc call takes neither an axis count nor a circle count, so
                        // item.Circle is ignored on this path.
                        result = this.Client.ArcMoveMulticoor((ushort)liner,
                            axis, pos2, cen2,
                            (ushort)(item.CCW ? 1 : 0),
                            (ushort)(item.IsAbs ? 1 : 0)
                            );
                    }
                }
                else if (this.LinerMode == LinerModes.Buffer)
                {
                    result = this.Client.ContiArcMoveCenterUnit((ushort)liner,
                        (ushort)axis.Length, axis, pos, cen,
                        (ushort)(item.CCW ? 1 : 0), cir, (ushort)(item.IsAbs ? 1 : 0), mark);
                }
            }
            else if (t == typeof(LinerArcRadius))
            {
                LinerArcRadius item = lineritem as LinerArcRadius;
                this.LinerSetProfile(liner, item.Profile);

                ushort[] axis = ToAxisIndex(item.Axis);
                double[] pos = item.Pos.ToArray();
                int cir = item.Circle;
                if (this.LinerMode == LinerModes.Single)
                {
                    result = this.Client.ArcMoveRadiusUnit((ushort)liner,
                        (ushort)axis.Length, axis, pos, item.Radius,
                        (ushort)(item.CCW ? 1 : 0), cir, (ushort)(item.IsAbs ? 1 : 0));
                }
                else if (this.LinerMode == LinerModes.Buffer)
                {
                    result = this.Client.ContiArcMoveRadiusUnit((ushort)liner,
                        (ushort)axis.Length, axis, pos, item.Radius,
                        (ushort)(item.CCW ? 1 : 0), cir, (ushort)(item.IsAbs ? 1 : 0), mark);
                }
            }
            else if (t == typeof(LinerArc3Points))
            {
                LinerArc3Points item = lineritem as LinerArc3Points;
                this.LinerSetProfile(liner, item.Profile);

                ushort[] axis = ToAxisIndex(item.Axis);
                double[] pos = item.Pos.ToArray();
                double[] mid = item.Mid.ToArray();
                int cir = item.Circle;
                if (this.LinerMode == LinerModes.Single)
                {
                    result = this.Client.ArcMove3pointsUnit((ushort)liner,
                        (ushort)axis.Length, axis, pos, mid,
                        cir, (ushort)(item.IsAbs ? 1 : 0));
                }
                else if (this.LinerMode == LinerModes.Buffer)
                {
                    result = this.Client.ContiArcMove3pointsUnit((ushort)liner,
                        (ushort)axis.Length, axis, pos, mid,
                        cir, (ushort)(item.IsAbs ? 1 : 0), mark);
                }
            }
            else if (t == typeof(LinerHelixCenter))
            {
                // Helix items use the same arc calls as the matching arc type, with the axis count
                // taken from item.Axis.
                LinerHelixCenter item = lineritem as LinerHelixCenter;
                this.LinerSetProfile(liner, item.Profile);

                ushort[] axis = ToAxisIndex(item.Axis);
                double[] pos = item.Pos.ToArray();
                double[] cen = item.Center.ToArray();
                int cir = item.Circle;
                if (this.LinerMode == LinerModes.Single)
                {
                    result = this.Client.ArcMoveCenterUnit((ushort)liner,
                        (ushort)axis.Length, axis, pos, cen,
                        (ushort)(item.CCW ? 1 : 0), cir, (ushort)(item.IsAbs ? 1 : 0));
                }
                else if (this.LinerMode == LinerModes.Buffer)
                {
                    result = this.Client.ContiArcMoveCenterUnit((ushort)liner,
                        (ushort)axis.Length, axis, pos, cen,
                        (ushort)(item.CCW ? 1 : 0), cir, (ushort)(item.IsAbs ? 1 : 0), mark);
                }
            }
            else if (t == typeof(LinerHelixRadius))
            {
                LinerHelixRadius item = lineritem as LinerHelixRadius;
                this.LinerSetProfile(liner, item.Profile);

                ushort[] axis = ToAxisIndex(item.Axis);
                double[] pos = item.Pos.ToArray();
                int cir = item.Circle;
                if (this.LinerMode == LinerModes.Single)
                {
                    result = this.Client.ArcMoveRadiusUnit((ushort)liner,
                        (ushort)axis.Length, axis, pos, item.Radius,
                        (ushort)(item.CCW ? 1 : 0), cir, (ushort)(item.IsAbs ? 1 : 0));
                }
                else if (this.LinerMode == LinerModes.Buffer)
                {
                    result = this.Client.ContiArcMoveRadiusUnit((ushort)liner,
                        (ushort)axis.Length, axis, pos, item.Radius,
                        (ushort)(item.CCW ? 1 : 0), cir, (ushort)(item.IsAbs ? 1 : 0), mark);
                }
            }
            else if (t == typeof(LinerHelix3Points))
            {
                LinerHelix3Points item = lineritem as LinerHelix3Points;
                this.LinerSetProfile(liner, item.Profile);

                ushort[] axis = ToAxisIndex(item.Axis);
                double[] pos = item.Pos.ToArray();
                double[] mid = item.Mid.ToArray();
                int cir = item.Circle;
                if (this.LinerMode == LinerModes.Single)
                {
                    result = this.Client.ArcMove3pointsUnit((ushort)liner,
                        (ushort)axis.Length, axis, pos, mid,
                        cir, (ushort)(item.IsAbs ? 1 : 0));
                }
                else if (this.LinerMode == LinerModes.Buffer)
                {
                    result = this.Client.ContiArcMove3pointsUnit((ushort)liner,
                        (ushort)axis.Length, axis, pos, mid,
                        cir, (ushort)(item.IsAbs ? 1 : 0), mark);
                }
            }
            else if (t == typeof(LinerDelay))
            {
                // Delay, input wait and all IO, PWM, DA and speed items below exist only in Buffer
                // mode. In Single mode each one sets isnotsupport and is reported as an
                // unsupported type.
                LinerDelay item = lineritem as LinerDelay;
                if (this.LinerMode == LinerModes.Single)
                {
                    isnotsupport = true;
                }
                else
                {
                    result = this.Client.ContiDelay((ushort)liner, item.Time, mark);
                }
            }
            else if (t == typeof(LinerWaitInput))
            {
                LinerWaitInput item = lineritem as LinerWaitInput;
                if (this.LinerMode == LinerModes.Single)
                {
                    isnotsupport = true;
                }
                else
                {
                    // The input state is sent as 1 for true and 0 for false, together with
                    // item.Time and the row mark.
                    result = this.Client.ContiWaitInput((ushort)liner,
                        (ushort)item.IO, (ushort)(item.Status ? 1 : 0), item.Time, mark);
                }
            }
            else if (t == typeof(LinerStartDelayOutput))
            {
                LinerStartDelayOutput item = lineritem as LinerStartDelayOutput;
                if (this.LinerMode == LinerModes.Single)
                {
                    isnotsupport = true;
                }
                else
                {
                    // DelayMode Time sends 0 and Dist sends 1. No mark is passed for
                    // the start, stop and output IO actions.
                    result = this.Client.ContiDelayOutbitToStart((ushort)liner,
                        (ushort)item.IO, (ushort)(item.Status ? 1 : 0), item.DelayValue, (ushort)(item.DelayMode == TimeDist.Time ? 0 : 1), item.ReverseTime);
                }
            }
            else if (t == typeof(LinerEndDelayOutput))
            {
                LinerEndDelayOutput item = lineritem as LinerEndDelayOutput;
                if (this.LinerMode == LinerModes.Single)
                {
                    isnotsupport = true;
                }
                else
                {
                    // The stop-delay output call takes no time or distance mode, unlike the start
                    // and ahead variants.
                    result = this.Client.ContiDelayOutbitToStop((ushort)liner,
                        (ushort)item.IO, (ushort)(item.Status ? 1 : 0), item.DelayValue, item.ReverseTime);
                }
            }
            else if (t == typeof(LinerEndAheadOutput))
            {
                LinerEndAheadOutput item = lineritem as LinerEndAheadOutput;
                if (this.LinerMode == LinerModes.Single)
                {
                    isnotsupport = true;
                }
                else
                {
                    // AheadMode is encoded the same way as DelayMode on start: Time sends 0 and
                    // any other value sends 1.
                    result = this.Client.ContiAheadOutbitToStop((ushort)liner,
                        (ushort)item.IO, (ushort)(item.Status ? 1 : 0), item.AheadValue, (ushort)(item.AheadMode == TimeDist.Time ? 0 : 1), item.ReverseTime);
                }
            }
            else if (t == typeof(LinerOutput))
            {
                LinerOutput item = lineritem as LinerOutput;
                if (this.LinerMode == LinerModes.Single)
                {
                    isnotsupport = true;
                }
                else
                {
                    result = this.Client.ContiWriteOutbit((ushort)liner,
                        (ushort)item.IO, (ushort)(item.Status ? 1 : 0), item.ReverseTime);
                }
            }
            else if (t == typeof(LinerClearIOAction))
            {
                LinerClearIOAction item = lineritem as LinerClearIOAction;
                if (this.LinerMode == LinerModes.Single)
                {
                    isnotsupport = true;
                }
                else
                {
                    // Packs Mask into a bit field with Mask[0] as bit 0. For example, Mask [true,
                    // false, true] gives 1, then 2, then 4, then 5 across the loop, which is
                    // binary 101. Entries beyond 32 shift earlier bits out of the uint.
                    uint bit = 0;
                    for (int j = item.Mask.Length - 1; j >= 0; j--)
                    {
                        bit |= (uint)(item.Mask[j] ? 1 : 0);
                        // The shift is skipped for the last entry, j = 0, so the lowest mask entry
                        // lands in bit 0 rather than bit 1.
                        if (j > 0) bit <<= 1;
                    }
                    result = this.Client.ContiClearIoAction((ushort)liner, bit);
                }
            }
            else if (t == typeof(LinerStartDelayPWM))
            {
                LinerStartDelayPWM item = lineritem as LinerStartDelayPWM;
                if (this.LinerMode == LinerModes.Single)
                {
                    isnotsupport = true;
                }
                else
                {
                    // Like the output actions, the PWM start-delay and stop-ahead calls carry no
                    // row mark.
                    result = this.Client.ContiDelayPwmToStart((ushort)liner,
                       (ushort)item.IO, (ushort)(item.Status ? 1 : 0), item.DelayValue, (ushort)(item.DelayMode == TimeDist.Time ? 0 : 1), item.ReverseTime);
                }
            }
            else if (t == typeof(LinerEndAheadPWM))
            {
                LinerEndAheadPWM item = lineritem as LinerEndAheadPWM;
                if (this.LinerMode == LinerModes.Single)
                {
                    isnotsupport = true;
                }
                else
                {
                    result = this.Client.ContiAheadPwmToStop((ushort)liner,
                       (ushort)item.IO, (ushort)(item.Status ? 1 : 0), item.AheadValue, (ushort)(item.AheadMode == TimeDist.Time ? 0 : 1), item.ReverseTime);
                }
            }
            else if (t == typeof(LinerPWM))
            {
                LinerPWM item = lineritem as LinerPWM;
                if (this.LinerMode == LinerModes.Single)
                {
                    isnotsupport = true;
                }
                else
                {
                    result = this.Client.ContiWritePwm((ushort)liner,
                        (ushort)item.IO, (ushort)(item.Status ? 1 : 0), item.ReverseTime);
                }
            }
            else if (t == typeof(LinerDA))
            {
                LinerDA item = lineritem as LinerDA;
                if (this.LinerMode == LinerModes.Single)
                {
                    isnotsupport = true;
                }
                else
                {
                    // The DA enable call passes the row mark, like the motion segments.
                    result = this.Client.ContiSetDAEnable((ushort)liner, (ushort)item.Channel, item.Enable, mark);
                }
            }
            else if (t == typeof(LinerChangeSpeed))
            {
                LinerChangeSpeed item = lineritem as LinerChangeSpeed;
                if (this.LinerMode == LinerModes.Single)
                {
                    isnotsupport = true;
                }
                else
                {
                    // item.Percent is sent as the override value for the list.
                    result = this.Client.ContiSetOverride((ushort)liner, item.Percent);
                }
            }
            else
            {
                // An unknown type also leaves result false, so the row-number error follows this
                // message.
                this.OutputErrorMessage(string.Format("未知类型数据:{0}", lineritem.Name));
            }

            // The row shown is mark + 1, so the first queued item, which has mark 0, is reported
            // as row 1.
            if (!result)
            {
                if (isnotsupport) this.OutputErrorMessage(string.Format("不支持类型数据:{0}", lineritem.Name));
                else this.OutputErrorMessage(string.Format("第[{0}]行数据错误", (mark + 1)));
            }
        }

        /// <summary>
        /// Sends a segment's vector speed profile, and its S-curve value when the feature set
        /// supports it. Returns false only when the speed profile call fails. The S-curve result
        /// does not change the return value.
        /// </summary>
        private bool LinerSetProfile(int liner, LinerPositionProfile profile)
        {
            // A null profile sends nothing and counts as success, so the previously applied speeds
            // carry over to this segment.
            if (profile == null) return true;

            bool result = false;
            //速度参数
            result = this.Client.SetVectorProfileUnit((ushort)liner,
                profile.StartSpeed, profile.LinerSpeed, profile.Acc, profile.Dec, profile.EndSpeed);

            // On failure the S-curve step is skipped.
            if (!result)
            {
                return false;
            }

            //SCurve
            if (this.LinerFeature.LinerBufferProfileTypeHas(MotionControllerLinerProfileTypes.SCurve))
            {
                // This S-curve setting applies only when the feature reports SCurve support for
                // buffer profiles. LinerBegin applies the run-wide S-curve without that check.
                result = this.Client.SetVectorSProfile((ushort)liner, (ushort)profile.SCurve);
            }

            return true;
        }

        #region 同步

        /// <summary>
        /// 齿轮耦合
        /// </summary>
        public override MotionControllerResult GearSetFollowProfile(int axis, bool enabled, int master)
        {
            bool result = false;
            // The last argument is a fixed 0. The enabled flag is sent as 1 or 0 and master as the
            // master axis number.
            result = this.Client.SetGearFollowProfile((ushort)axis, (ushort)(enabled ? 1 : 0), (ushort)master, 0);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        /// <summary>
        /// 齿轮耦合
        /// </summary>
        public override MotionControllerResult GearGetFollowProfile(int axis, ref bool enabled, ref int master)
        {
            bool result = false;

            ushort en = 0;
            ushort mst = 0;
            double ratio = 0;
            // The ratio read back is discarded. Any nonzero enable value reads back as true.
            result = this.Client.GetGearFollowProfile((ushort)axis, ref en, ref mst, ref ratio);
            if (result)
            {
                enabled = en == 0 ? false : true;
                master = mst;
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult GearSetErrorProtect(int axis, bool enabled, int dstp_error, int emg_error)
        {
            bool result = false;
            // Negative error limits wrap when cast to uint, so -1 is sent as 4294967295.
            result = this.Client.SetGrantErrorProtect((ushort)axis, (ushort)(enabled ? 1 : 0), (uint)dstp_error, (uint)emg_error);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        public override MotionControllerResult GearGetErrorProtect(int axis, ref bool enabled, ref int dstp_error, ref int emg_error)
        {
            bool result = false;

            ushort en = 0;
            uint dstp = 0;
            uint emg = 0;
            // The two limits are read as uint and cast back to int, so a value above int.MaxValue
            // comes back negative.
            result = this.Client.GetGrantErrorProtect((ushort)axis, ref en, ref dstp, ref emg);
            if (result)
            {
                enabled = en == 0 ? false : true;
                dstp_error = (int)dstp;
                emg_error = (int)emg;
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        #endregion

        #region 比较功能

        /// <summary>
        /// 设置比较器参数
        /// </summary>
        public override MotionControllerResult CompareSet(int axis, bool enabled, PositionSources source)
        {
            bool result = false;
            // Cmd maps to 0 and every other source maps to 1. Reading back, 0 gives Cmd and any
            // nonzero value gives Ref.
            result = this.Client.CompareSetConfig((ushort)axis, (ushort)(enabled ? 1 : 0), (ushort)(source == PositionSources.Cmd ? 0 : 1));
            if (result)
            {
                return MotionControllerResult.Success;
            }

            return MotionControllerResult.Error;
        }
        /// <summary>
        /// 获取比较器参数
        /// </summary>
        public override MotionControllerResult CompareGet(int axis, ref bool enabled, ref PositionSources source)
        {
            bool result = false;
            ushort en = 0;
            ushort so = 0;
            // This read has no connection check, unlike the count and current-point getters below.
            result = this.Client.CompareGetConfig((ushort)axis, ref en, ref so);
            if (result)
            {
                enabled = en == 0 ? false : true;
                source = so == 0 ? PositionSources.Cmd : PositionSources.Ref;
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        /// <summary>
        /// 清除比较位置表
        /// </summary>
        public override MotionControllerResult CompareClear(int axis)
        {
            bool result = false;
            result = this.Client.CompareClearPoints((ushort)axis);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        /// <summary>
        /// 添加比较位置信息
        /// </summary>
        public override MotionControllerResult CompareAdd(int axis, double pos, bool dir, CompareActions action, int param)
        {
            bool result = false;
            ushort ac = (ushort)CompareActionToInt(action);
            // The position is truncated to int before sending, so 100.9 becomes 100. The action is
            // encoded by CompareActionToInt and param is cast to uint.
            result = this.Client.CompareAddPoint((ushort)axis, (int)pos, (ushort)(dir ? 1 : 0),
                ac, (uint)param);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        /// <summary>
        ///添加比较位置信息
        /// </summary>
        public override MotionControllerResult CompareAdd(int axis, double pos, bool dir, int io, int cycle, bool logic)
        {
            bool result = false;
            // This overload sends an IO bit and cycle instead of an action. io is first narrowed
            // to ushort, so 65537 becomes 1.
            result = this.Client.CompareAddPoint((ushort)axis, (int)pos, (ushort)(dir ? 1 : 0),
                 (uint)(ushort)io, (uint)cycle, (ushort)(logic ? 1 : 0));
            if (result)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        /// <summary>
        /// 获取比较位置
        /// </summary>
        public override MotionControllerResult CompareGetCurrent(int axis, ref double pos)
        {
            // Read methods return NoConnect before touching Client, while the set, clear and add
            // methods call Client without this check.
            if (!this.IsConnected) return MotionControllerResult.NoConnect;

            bool result = false;
            int value = 0;

            result = this.Client.CompareGetCurrentPoint((ushort)axis, ref value);

            if (result)
            {
                // The controller reports an integer position, which is widened to double
                // unchanged.
                pos = value;
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        /// <summary>
        /// 获取比较器已比较的位置数量
        /// </summary>
        public override MotionControllerResult CompareGetRunnedCount(int axis, ref int count)
        {
            if (!this.IsConnected) return MotionControllerResult.NoConnect;

            bool result = false;
            // count is passed straight through to the controller and is left as written there even
            // when the call fails.
            result = this.Client.CompareGetPointsRunned((ushort)axis, ref count);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        /// <summary>
        /// 获取比较器未比较的位置数量
        /// </summary>
        public override MotionControllerResult CompareGetRemainCount(int axis, ref int count)
        {
            if (!this.IsConnected) return MotionControllerResult.NoConnect;

            bool result = false;
            result = this.Client.CompareGetPointsRemained((ushort)axis, ref count);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        #region 比较功能(二维)

        /// <summary>
        /// 设置比较器参数
        /// </summary>
        public override MotionControllerResult Compare2DSet(bool enabled, PositionSources source)
        {
            bool result = false;
            // The two-dimensional compare uses the Extern calls, which take no axis and act on the
            // single shared 2D comparator.
            result = this.Client.CompareSetConfigExtern((ushort)(enabled ? 1 : 0), (ushort)(source == PositionSources.Cmd ? 0 : 1));
            if (result)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        /// <summary>
        /// 获取比较器参数
        /// </summary>
        public override MotionControllerResult Compare2DGet(ref bool enabled, ref PositionSources source)
        {
            bool result = false;
            ushort en = 0;
            ushort so = 0;
            // Decoded the same way as CompareGet: any nonzero enable reads as true, and 0 for the
            // source reads as Cmd.
            result = this.Client.CompareGetConfigExtern(ref en, ref so);
            if (result)
            {
                enabled = en == 0 ? false : true;
                source = so == 0 ? PositionSources.Cmd : PositionSources.Ref;
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        /// <summary>
        /// 清除比较位置表
        /// </summary>
        public override MotionControllerResult Compare2DClear()
        {
            bool result = false;
            result = this.Client.CompareClearPointsExtern();
            if (result)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }

        /// <summary>
        /// 添加比较位置信息
        /// </summary>
        public override MotionControllerResult Compare2DAdd(int[] axis, double[] pos, bool[] dir, CompareActions action, int param)
        {
            bool result = false;

            // The three arrays are converted independently, each to its own length. Positions are
            // truncated toward zero and directions become 1 or 0.
            ushort[] _axis = new ushort[axis.Length];
            for (int i = 0; i < _axis.Length; i++)
            {
                _axis[i] = (ushort)axis[i];
            }
            int[] _pos = new int[pos.Length];
            for (int i = 0; i < _pos.Length; i++)
            {
                _pos[i] = (int)pos[i];
            }
            ushort[] _dir = new ushort[dir.Length];
            for (int i = 0; i < _dir.Length; i++)
            {
                _dir[i] = (ushort)(dir[i] ? 1 : 0);
            }
            ushort ac = (ushort)CompareActionToInt(action);

            // The converted axis, position and direction arrays are passed as parallel arrays to
            // the Extern add call, together with the encoded action and param.
            result = this.Client.CompareAddPointExtern(_axis, _pos, _dir, ac, (uint)param);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        /// <summary>
        /// 获取比较位置
        /// </summary>
        public override MotionControllerResult Compare2DGetCurrent(double[] pos)
        {
            if (!this.IsConnected) return MotionControllerResult.NoConnect;

            bool result = false;
            // The buffer is sized from the caller's pos array, so the caller decides how many
            // points are read. pos is written only when the call succeeds.
            int[] value = new int[pos.Length];
            result = this.Client.CompareGetCurrentPointExtern(value);

            if (result)
            {
                for (int i = 0; i < value.Length; i++)
                {
                    pos[i] = value[i];
                }

                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        /// <summary>
        /// 获取比较器已比较的位置数量
        /// </summary>
        public override MotionControllerResult Compare2DGetRunnedCount(ref int count)
        {
            if (!this.IsConnected) return MotionControllerResult.NoConnect;

            bool result = false;
            result = this.Client.CompareGetPointsRunnedExtern(ref count);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        /// <summary>
        /// 获取比较器未比较的位置数量
        /// </summary>
        public override MotionControllerResult Compare2DGetRemainCount(ref int count)
        {
            if (!this.IsConnected) return MotionControllerResult.NoConnect;

            bool result = false;
            result = this.Client.CompareGetPointsRemainedExtern(ref count);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        #endregion
        #endregion

        #region 锁存功能
        public override MotionControllerResult CompareHSetMode(int cmp, CompareHModes mode)
        {
            bool result = false;
            ushort m = 0;
            // Maps the mode to the controller code: Disabled 0, Equal 1, Less 2, Greater 3, Queue
            // 4, Linear 5. Any value not listed leaves m at 0, the same as Disabled.
            switch (mode)
            {
                case CompareHModes.Disabled:
                    m = 0;
                    break;
                case CompareHModes.Equal:
                    m = 1;
                    break;
                case CompareHModes.Less:
                    m = 2;
                    break;
                case CompareHModes.Greater:
                    m = 3;
                    break;
                case CompareHModes.Queue:
                    m = 4;
                    break;
                case CompareHModes.Linear:
                    m = 5;
                    break;
            }
            // cmp is narrowed to ushort and selects which high-speed comparator receives the mode.
            result = this.Client.HcmpSetMode((ushort)cmp, m);
            if (result)
            {
                return MotionControllerResult.Success;
            }
            return MotionControllerResult.Error;
        }
        #endregion
    }
}
