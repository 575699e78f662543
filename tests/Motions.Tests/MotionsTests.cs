using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using Evmenex.DMCMotion.Motions;
using Xunit;

namespace Motions.Tests
{
    /// <summary>
    /// The simulated cards and MotionControllerContext.Manager are process-wide, so every test of
    /// this project runs in this one collection, one after another.
    /// </summary>
    [CollectionDefinition("simulated cards", DisableParallelization = true)]
    public class SimulatedCardsCollection
    {
    }

    /// <summary>
    /// Jobs the windows run through MotionControllerContext.Manager against the simulated cards
    /// (the default three: 0x3800 pulse, 0x3032 EtherCAT, 0x23032 RTEX).
    /// </summary>
    [Collection("simulated cards")]
    public class MotionsTests
    {
        static MotionControllerManager Scan()
        {
            MotionControllerManager manager = MotionControllerContext.Manager;
            manager.Init();
            return manager;
        }

        static T Card<T>() where T : MotionControllerBase
        {
            MotionControllerManager manager = Scan();
            for (int i = 0; i < manager.Items.Count; i++)
            {
                if (manager.Items[i] is T)
                    return (T)manager.Items[i];
            }
            throw new InvalidOperationException(typeof(T).Name + " not found");
        }

        /// <summary>
        /// Sets the speed profile of the axes as the test windows do before they move them.
        /// </summary>
        static void Ready(MotionControllerBase motion, params int[] axes)
        {
            foreach (int axis in axes)
            {
                MotionControllerBase.AxisMoveProfile profile = new MotionControllerBase.AxisMoveProfile();
                profile.Speed = 20000;
                profile.Acc = 0.02;
                profile.Dec = 0.02;
                Assert.Equal(MotionControllerResult.Success, motion.SetMoveProfile(axis, profile));
            }
        }

        static void WaitIdle(MotionControllerBase motion, int axis)
        {
            bool moving = true;
            DateTime end = DateTime.Now.AddSeconds(10);
            do
            {
                Thread.Sleep(10);
                Assert.Equal(MotionControllerResult.Success, motion.IsMoving(axis, ref moving));
            } while (moving && DateTime.Now < end);
            Assert.False(moving);
        }

        static double Position(MotionControllerBase motion, int axis)
        {
            double pos = double.NaN;
            Assert.Equal(MotionControllerResult.Success, motion.GetPosition(axis, ref pos));
            return pos;
        }

        [Fact]
        public void ScanBuildsTheModelOfEachCardAndKeepsThemOnRescan()
        {
            List<MessageOutputEventArgs> log = new List<MessageOutputEventArgs>();
            EventHandler handler = (s, e) => { lock (log) log.Add((MessageOutputEventArgs)e); };
            MotionControllerContext.MessageOutput += handler;
            MotionControllerManager manager;
            try
            {
                manager = Scan();
            }
            finally
            {
                MotionControllerContext.MessageOutput -= handler;
            }

            Assert.Equal(3, manager.Items.Count);
            MotionControllerBase pulse = manager.Items[0];
            MotionControllerBase ethercat = manager.Items[1];
            MotionControllerBase rtex = manager.Items[2];
            Assert.IsType<MotionControllerDMC3800>(pulse);
            Assert.IsType<MotionControllerDMCE3032>(ethercat);
            Assert.IsType<MotionControllerDMCR3032>(rtex);
            Assert.True(pulse.IsConnected && ethercat.IsConnected && rtex.IsConnected);

            Assert.Equal(8, pulse.AxisFeature.AxisNum);
            Assert.True(ethercat.EtherCATFeature.Enabled);
            Assert.False(ethercat.RTEXFeature.Enabled);
            Assert.True(rtex.RTEXFeature.Enabled);
            // Bus cards count the axes of their slaves (two drives each by default).
            Assert.Equal(2, ethercat.AxisFeature.AxisNumEx);
            Assert.Equal(2, rtex.AxisFeature.AxisNum);
            // Init sized the settings to the final axis count.
            Assert.Equal(2, ((double[])ethercat.MotionControllerSet.SetSpeed.Value).Length);

            Assert.Contains(log, m => m.Message.StartsWith("dmc_board_init()=") && !m.IsError);
            Assert.Contains(log, m => m.Message.StartsWith("dmc_get_CardInfList(3,"));

            manager.Init();
            Assert.Same(pulse, manager.Items[0]);
            Assert.Same(rtex, manager.Items[2]);

            // Every other card code the manager knows, and one it does not.
            try
            {
                Environment.SetEnvironmentVariable("LTDMC_SIM_CARDS", "0x2032,0x13032,0x5016,0x3600,0x8003,0x5800,0x25032,0x7777");
                manager.Close();
                manager.Init();
                Assert.Equal(new[] { typeof(MotionControllerDMCE2032), typeof(MotionControllerDMCE3032), typeof(MotionControllerDMCE5016),
                                     typeof(MotionControllerDMC3600), typeof(MotionControllerDMC3C00), typeof(MotionControllerDMC5800),
                                     typeof(MotionControllerDMCR5032), typeof(MotionControllerDMCUnkown) },
                             Enumerable.Range(0, manager.Items.Count).Select(i => manager.Items[i].GetType()).ToArray());
                Assert.True(Enumerable.Range(0, 3).All(i => manager.Items[i].EtherCATFeature.Enabled && manager.Items[i].AxisFeature.AxisNum == 2));
                Assert.Equal("XJ-8003", manager.Items[4].ControllerFeature.ModelName);
                Assert.Equal(0x7777, manager.Items[7].ControllerFeature.ModelId);
                Assert.Equal("未知:7777", manager.Items[7].ControllerFeature.ModelName);
            }
            finally
            {
                Environment.SetEnvironmentVariable("LTDMC_SIM_CARDS", null);
                manager.Close();
                manager.Init();
            }
            Assert.Equal(3, manager.Items.Count);
        }

        [Fact]
        public void SingleAxisPointMoveJogStopAndHome()
        {
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            Ready(motion, 0);
            Assert.Equal(MotionControllerResult.Success, motion.SetPosition(0, 0));

            Assert.Equal(MotionControllerResult.Success, motion.PMove(0, 1000, true));
            WaitIdle(motion, 0);
            Assert.Equal(1000, Position(motion, 0));
            Assert.Equal(MotionControllerResult.Success, motion.PMove(0, -300, false));
            WaitIdle(motion, 0);
            Assert.Equal(700, Position(motion, 0));

            bool moving = false;
            Assert.Equal(MotionControllerResult.Success, motion.VMove(0, true));
            Thread.Sleep(50);
            Assert.Equal(MotionControllerResult.Success, motion.IsMoving(0, ref moving));
            Assert.True(moving);
            Assert.Equal(MotionControllerResult.Success, motion.Stop(0, false));
            WaitIdle(motion, 0);
            Assert.True(Position(motion, 0) > 700);

            HomeResult home = HomeResult.Error;
            Assert.Equal(MotionControllerResult.Success, motion.HomeMove(0));
            WaitIdle(motion, 0);
            Assert.Equal(MotionControllerResult.Success, motion.GetHomeResult(0, ref home));
            Assert.Equal(HomeResult.Success, home);
            Assert.Equal(0, Position(motion, 0));
        }

        [Fact]
        public void InterpolationSingleAndContinuousBuffer()
        {
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            motion.SetPosition(1, 0);
            motion.SetPosition(2, 0);
            MotionControllerBase.LinerProfile profile = new MotionControllerBase.LinerProfile();
            profile.Speed = 20000;
            profile.Acc = 0.02;
            profile.Dec = 0.02;

            motion.LinerMode = LinerModes.Single;
            Assert.Equal(MotionControllerResult.Success, motion.SetLinerProfile(0, profile));
            Assert.Equal(MotionControllerResult.Success, motion.LinerBegin(0, new[] { 1, 2 }));
            motion.LinerAdd(Line(new[] { 1, 2 }, new[] { 2000.0, 3000.0 }));
            Assert.Equal(MotionControllerResult.Success, motion.LinerEnd(0));
            Assert.Equal(2000, Position(motion, 1));
            Assert.Equal(3000, Position(motion, 2));

            motion.LinerMode = LinerModes.Buffer;
            Assert.Equal(MotionControllerResult.Success, motion.SetLinerProfile(0, profile));
            Assert.Equal(MotionControllerResult.Success, motion.LinerBegin(0, new[] { 1, 2 }));
            motion.LinerAdd(Line(new[] { 1, 2 }, new[] { 500.0, 600.0 }));
            motion.LinerAdd(Line(new[] { 1, 2 }, new[] { -100.0, 50.0 }));
            Assert.Equal(MotionControllerResult.Success, motion.LinerEnd(0));

            LinerStates state = LinerStates.Running;
            DateTime end = DateTime.Now.AddSeconds(10);
            do
            {
                Thread.Sleep(10);
                Assert.Equal(MotionControllerResult.Success, motion.LinerGetState(0, ref state));
            } while (state == LinerStates.Running && DateTime.Now < end);
            Assert.Equal(LinerStates.Stop, state);
            Assert.Equal(-100, Position(motion, 1));
            Assert.Equal(50, Position(motion, 2));
            motion.LinerMode = LinerModes.None;
        }

        static MotionControllerBase.LinerLine Line(int[] axes, double[] pos)
        {
            MotionControllerBase.LinerLine line = new MotionControllerBase.LinerLine();
            line.Axis.AddRange(axes);
            line.Pos.AddRange(pos);
            line.IsAbs = true;
            return line;
        }

        [Fact]
        public void PvtTableAndMove()
        {
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            motion.SetPosition(3, 0);
            Assert.Equal(MotionControllerResult.Success,
                motion.PvtTable(3, new[] { 0.0, 0.05, 0.1 }, new[] { 0.0, 400.0, 1000.0 }, new[] { 0.0, 10000.0, 0.0 }));
            Assert.Equal(MotionControllerResult.Success, motion.PvtMove(new[] { 3 }));
            WaitIdle(motion, 3);
            Assert.Equal(1000, Position(motion, 3));
        }

        [Fact]
        public void IOWriteReadAndReverse()
        {
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            bool status = false;
            Assert.Equal(MotionControllerResult.Success, motion.WriteIOOut(3, true));
            Assert.Equal(MotionControllerResult.Success, motion.ReadIOOut(3, ref status));
            Assert.True(status);

            bool[] outs = new bool[motion.IOFeature.OutNum];
            Assert.Equal(MotionControllerResult.Success, motion.ReadIOOut(outs));
            Assert.True(outs[3]);
            Assert.False(outs[4]);

            Assert.Equal(MotionControllerResult.Success, motion.WriteIOOutReverse(3));
            motion.ReadIOOut(3, ref status);
            Assert.False(status);

            bool[] ins = new bool[motion.IOFeature.InNum];
            Assert.Equal(MotionControllerResult.Success, motion.ReadIOIn(ins));
            Assert.Equal(MotionControllerResult.Success, motion.ReadIOIn(0, ref status));
        }

        [Fact]
        public void LatchAndCompareSetUpAndCounts()
        {
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            int flag = -1;
            Assert.Equal(MotionControllerResult.Success, motion.LatchSetMode(4, LatchModes.Single, PositionSources.Encoder));
            LatchModes mode = LatchModes.None;
            PositionSources source = PositionSources.None;
            Assert.Equal(MotionControllerResult.Success, motion.LatchGetMode(4, ref mode, ref source));
            Assert.Equal(LatchModes.Single, mode);
            Assert.Equal(PositionSources.Encoder, source);
            Assert.Equal(MotionControllerResult.Success, motion.LatchResetFlag(4));
            Assert.Equal(MotionControllerResult.Success, motion.LatchGetFlag(4, ref flag));
            Assert.Equal(0, flag);

            int remain = -1, runned = -1;
            Ready(motion, 5);
            motion.SetPosition(5, 0);
            Assert.Equal(MotionControllerResult.Success, motion.CompareSet(5, true, PositionSources.Cmd));
            Assert.Equal(MotionControllerResult.Success, motion.CompareClear(5));
            Assert.Equal(MotionControllerResult.Success, motion.CompareAdd(5, 100, true, CompareActions.ActionIOOn, 1));
            Assert.Equal(MotionControllerResult.Success, motion.CompareAdd(5, 5000, true, CompareActions.ActionIOOff, 1));
            Assert.Equal(MotionControllerResult.Success, motion.CompareGetRemainCount(5, ref remain));
            Assert.Equal(2, remain);

            motion.PMove(5, 1000, true);
            WaitIdle(motion, 5);
            motion.CompareGetRemainCount(5, ref remain);
            Assert.Equal(MotionControllerResult.Success, motion.CompareGetRunnedCount(5, ref runned));
            Assert.Equal(1, remain);
            Assert.Equal(1, runned);

            int hremain = -1, hrunned = -1;
            double hcurrent = double.NaN;
            Assert.Equal(MotionControllerResult.Success, motion.CompareHClear(0));
            Assert.Equal(MotionControllerResult.Success, motion.CompareHAdd(0, 10));
            Assert.Equal(MotionControllerResult.Success, motion.CompareHAdd(0, 20));
            Assert.Equal(MotionControllerResult.Success, motion.CompareHGetState(0, ref hremain, ref hcurrent, ref hrunned));
            Assert.Equal(2, hremain);
        }

        [Fact]
        public void AnalogPwmAndCanState()
        {
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            double value = 0, duty = 0, freq = 0;
            Assert.Equal(MotionControllerResult.Success, motion.DASetOutput(1, 2.5));
            Assert.Equal(MotionControllerResult.Success, motion.DAGetOutput(1, ref value));
            Assert.Equal(2.5, value);
            Assert.Equal(MotionControllerResult.Success, motion.ADGetInput(0, ref value));

            Assert.Equal(MotionControllerResult.Success, motion.PWMSetOutput(0, 0.25, 1000));
            Assert.Equal(MotionControllerResult.Success, motion.PWMGetOutput(0, ref duty, ref freq));
            Assert.Equal(0.25, duty);
            Assert.Equal(1000, freq);

            int nodes = 0;
            CANStates state = CANStates.Error;
            Assert.Equal(MotionControllerResult.Success, motion.CANSetState(2, CANStates.Connect, CANBaudRates.R500K));
            Assert.Equal(MotionControllerResult.Success, motion.CANGetState(ref nodes, ref state));
            Assert.Equal(2, nodes);
            Assert.Equal(CANStates.Norm, state);
            Assert.Equal(MotionControllerResult.Success, motion.CANSetState(2, CANStates.Disconnect, CANBaudRates.R500K));
            motion.CANGetState(ref nodes, ref state);
            Assert.Equal(CANStates.NoConnect, state);
        }

        [Fact]
        public void ParametersDownloadUploadAndIniExportImport()
        {
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            MotionControllerSetLTDMC set = (MotionControllerSetLTDMC)motion.MotionControllerSet;
            // The parameter window reads the card first, changes some values and writes them back.
            set.Init();
            Assert.Equal(MotionControllerResult.Success, motion.UploadSetting());
            ((double[])set.SetSpeed.Value)[1] = 1234;
            ((double[])set.SetAcc.Value)[1] = 0.2;
            ((HomeSpeedModes[])set.SetHomeSpeedMode.Value)[1] = HomeSpeedModes.HighSpeed;
            ((HomeModes[])set.SetHomeMode.Value)[1] = HomeModes.OnceEZ;
            ((PulseModes[])set.SetPulseMode.Value)[1] = PulseModes.DoublePulseLow;
            ((MotionControllerELLogicTypes[])set.SetELLogic.Value)[1] = MotionControllerELLogicTypes.ELPLow_ELNHigh;
            Assert.Equal(MotionControllerResult.Success, motion.DownloadSetting());

            set.Init();
            Assert.Equal(MotionControllerResult.Success, motion.UploadSetting());
            Assert.Equal(1234, ((double[])set.SetSpeed.Value)[1]);
            Assert.Equal(0.2, ((double[])set.SetAcc.Value)[1]);
            Assert.Equal(HomeSpeedModes.HighSpeed, ((HomeSpeedModes[])set.SetHomeSpeedMode.Value)[1]);
            Assert.Equal(HomeModes.OnceEZ, ((HomeModes[])set.SetHomeMode.Value)[1]);
            Assert.Equal(PulseModes.DoublePulseLow, ((PulseModes[])set.SetPulseMode.Value)[1]);
            Assert.Equal(MotionControllerELLogicTypes.ELPLow_ELNHigh, ((MotionControllerELLogicTypes[])set.SetELLogic.Value)[1]);

            string dir = Path.Combine(Path.GetTempPath(), "motionstests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string path = Path.Combine(dir, "motioncontroller.ini");
            Assert.Equal(MotionControllerResult.Success, motion.ExportSetting(path));
            Assert.Contains("SPEED2=1234", File.ReadAllText(path));

            set.Init();
            set.LoadIni(path);
            Assert.Equal(1234, ((double[])set.SetSpeed.Value)[1]);
            Assert.Equal(HomeModes.OnceEZ, ((HomeModes[])set.SetHomeMode.Value)[1]);
            Directory.Delete(dir, true);
        }

        [Fact]
        public void ErrorCodeLookup()
        {
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            Assert.Equal("执行成功", motion.GetErrorCodeDescription(0));
            Assert.Equal("等待超时", motion.GetErrorCodeDescription(258));
            Assert.Null(motion.GetErrorCodeDescription(99999));
            // Every bus code from 0x3000 to 0x3FFF reads as the 0x3000 entry.
            Assert.Equal("从站错误", motion.BusGetErrorCodeDescription(0x3ABC));
            Assert.Null(motion.BusGetErrorCodeDescription(0x4000));
        }

        [Fact]
        public void WarmColdAndOriginalReset()
        {
            MotionControllerBase pulse = Card<MotionControllerDMC3800>();
            MotionControllerBase ethercat = Card<MotionControllerDMCE3032>();
            Assert.Equal(MotionControllerResult.Success, pulse.WarmReset());
            Assert.Equal(MotionControllerResult.Success, pulse.ColdReset());
            Assert.Equal(MotionControllerResult.Success, ethercat.ColdReset());
            Assert.Equal(MotionControllerResult.Success, pulse.OriginalReset());

            MotionControllerManager manager = MotionControllerContext.Manager;
            manager.Reset();
            Assert.False(pulse.IsConnected);
            bool status = false;
            Assert.Equal(MotionControllerResult.NoConnect, pulse.ReadIOIn(0, ref status));
            manager.Init();
            Assert.True(pulse.IsConnected);
            Assert.Equal(MotionControllerResult.Success, pulse.ReadIOIn(0, ref status));
        }

        [Fact]
        public void SimulateModeOnBusCards()
        {
            MotionControllerBase ethercat = Card<MotionControllerDMCE3032>();
            MotionControllerBase rtex = Card<MotionControllerDMCR3032>();
            bool simulate = false;
            Assert.Equal(MotionControllerResult.Success, ethercat.EtherCATSetSimulateMode(true));
            Assert.Equal(MotionControllerResult.Success, ethercat.EtherCATGetSimulateMode(ref simulate));
            Assert.True(simulate);
            // Init reads the mode back from the card.
            ethercat.SystemFeature.SimulateMode = false;
            MotionControllerContext.Manager.Init();
            Assert.True(ethercat.SystemFeature.SimulateMode);
            Assert.Equal(MotionControllerResult.Success, ethercat.EtherCATSetSimulateMode(false));
            ethercat.EtherCATGetSimulateMode(ref simulate);
            Assert.False(simulate);

            Assert.Equal(MotionControllerResult.Success, rtex.RTEXSetSimulateMode(true));
            Assert.Equal(MotionControllerResult.Success, rtex.RTEXGetSimulateMode(ref simulate));
            Assert.True(simulate && rtex.SystemFeature.SimulateMode);
            rtex.RTEXSetSimulateMode(false);
        }

        [Fact]
        public void BusSettingsDownloadAndUploadThroughMemoryFiles()
        {
            MotionControllerBase ethercat = Card<MotionControllerDMCE3032>();
            MotionControllerBase rtex = Card<MotionControllerDMCR3032>();
            string data = null;
            Assert.Equal(MotionControllerResult.Success, ethercat.EtherCATDownloadSettings("<settings axis=\"轴0\" />"));
            Assert.Equal(MotionControllerResult.Success, ethercat.EtherCATUploadSettings(ref data));
            Assert.Equal("<settings axis=\"轴0\" />", data);
            Assert.Equal(MotionControllerResult.Success, ethercat.EtherCATDownloadENI("<EtherCATConfig />"));
            Assert.Equal(MotionControllerResult.Success, ethercat.EtherCATUploadENI(ref data));
            Assert.Equal("<EtherCATConfig />", data);

            Assert.Equal(MotionControllerResult.Success, rtex.RTEXDownloadSettings("<rtex cycle=\"1\" />"));
            Assert.Equal(MotionControllerResult.Success, rtex.RTEXUploadSettings(ref data));
            Assert.Equal("<rtex cycle=\"1\" />", data);
        }

        [Fact]
        public void DriverErrorsBecomeErrorResultsAndErrorLogLines()
        {
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            List<MessageOutputEventArgs> log = new List<MessageOutputEventArgs>();
            EventHandler handler = (s, e) => { lock (log) log.Add((MessageOutputEventArgs)e); };
            MotionControllerContext.MessageOutput += handler;
            try
            {
                // Axis 40 is not on the card, so the driver refuses it.
                Assert.Equal(MotionControllerResult.Error, motion.PMove(40, 10, true));
                Assert.Equal(MotionControllerResult.Success, motion.PMove(6, 10, true));
            }
            finally
            {
                MotionControllerContext.MessageOutput -= handler;
            }
            Assert.Contains(log, m => m.IsError && m.Message.StartsWith("dmc_pmove(0,40,10,1)="));
            Assert.Contains(log, m => !m.IsError && m.Message == "dmc_pmove(0,6,10,1)=0");
            // The refused call does not drop the link.
            Assert.True(motion.IsConnected);
        }

        [Fact]
        public void EnumsMapToTheDriverCodesBothWays()
        {
            MotionControllerBase pulse = Card<MotionControllerDMC3800>();
            MotionControllerBase rtex = Card<MotionControllerDMCR3032>();
            int[] codes = { 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 20, 21, 22, 23 };
            Assert.Equal(codes, codes.Select(n => pulse.HomeModeToInt(pulse.HomeModeFromInt(n))).ToArray());
            Assert.Equal(15, codes.Select(n => pulse.HomeModeFromInt(n)).Distinct().Count());
            Assert.Equal(1, pulse.HomeSpeedModeToInt(HomeSpeedModes.Two));
            Assert.Equal(PositionSources.Encoder, pulse.PositionSourceFromInt(pulse.PositionSourceToInt(PositionSources.Actual)));
            Assert.Equal(5, pulse.PulseModeToInt(PulseModes.DoublePulseLow));
            // The RTEX card swaps the handwheel codes of the pulse cards.
            Assert.Equal(0, pulse.HandwheelModeToInt(HandwheelModes.AB));
            Assert.Equal(1, rtex.HandwheelModeToInt(HandwheelModes.AB));
            Assert.Equal(HandwheelModes.PulseDir, rtex.HandwheelModeFromInt(0));
        }
    }
}
