/*
 * Tests the motion layer without windows, running the same jobs the windows run against the
 * simulated cards. Every scan goes through MotionControllerContext.Manager.
 * SimulatedCardsCollection puts all tests of this project in one collection with parallel runs
 * off, because the cards and the manager are shared by the process. The helpers rescan and pick a
 * card by controller type, poll an axis until it stops, and read a position with the call's result
 * asserted. The tests cover the model each scan builds and how driver results reach the
 * MessageOutput log. They also cover single jobs such as PVT, latch, CAN, settings, cold reset and
 * simulate mode, plus the mappings between enums and driver codes.
 */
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
        /// <summary>
        /// Each call rescans. As the first test shows, cards already found keep their objects
        /// across a rescan without Close.
        /// </summary>
        static MotionControllerManager Scan()
        {
            MotionControllerManager manager = MotionControllerContext.Manager;
            manager.Init();
            return manager;
        }

        /// <summary>
        /// Returns the first card that is a T, scanning again first. It throws when the scan found
        /// no such card.
        /// </summary>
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
        /// Polls IsMoving every 10 ms and stops early once the axis stops. If the axis still moves
        /// after 10 seconds, the final assert fails.
        /// </summary>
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
            // NaN is the start value, so a position never written stands out.
            double pos = double.NaN;
            Assert.Equal(MotionControllerResult.Success, motion.GetPosition(axis, ref pos));
            return pos;
        }

        [Fact]
        public void ScanBuildsTheModelOfEachCardAndKeepsThemOnRescan()
        {
            List<MessageOutputEventArgs> log = new List<MessageOutputEventArgs>();
            // The adds are locked so the list stays consistent if the event is raised from more
            // than one thread.
            EventHandler handler = (s, e) => { lock (log) log.Add((MessageOutputEventArgs)e); };
            MotionControllerContext.MessageOutput += handler;
            MotionControllerManager manager;
            try
            {
                manager = Scan();
            }
            finally
            {
                // The handler is only attached for the first scan, so the log holds that scan's
                // lines alone.
                MotionControllerContext.MessageOutput -= handler;
            }

            // With no override, the scan finds three cards in this order.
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

            // Each log line is the driver call with its arguments, followed by "=" and its return
            // code.
            Assert.Contains(log, m => m.Message.StartsWith("dmc_board_init()=") && !m.IsError);
            Assert.Contains(log, m => m.Message.StartsWith("dmc_get_CardInfList(3,"));

            // A rescan without Close keeps the same controller objects.
            manager.Init();
            Assert.Same(pulse, manager.Items[0]);
            Assert.Same(rtex, manager.Items[2]);

            // Every other card code the manager knows, and one it does not.
            try
            {
                // LTDMC_SIM_CARDS replaces the default list of simulated cards. Close comes first,
                // so Init builds new objects for the new list instead of keeping the old ones.
                Environment.SetEnvironmentVariable("LTDMC_SIM_CARDS", "0x2032,0x13032,0x5016,0x3600,0x8003,0x5800,0x25032,0x7777");
                manager.Close();
                manager.Init();
                Assert.Equal(new[] { typeof(MotionControllerDMCE2032), typeof(MotionControllerDMCE3032), typeof(MotionControllerDMCE5016),
                                     typeof(MotionControllerDMC3600), typeof(MotionControllerDMC3C00), typeof(MotionControllerDMC5800),
                                     typeof(MotionControllerDMCR5032), typeof(MotionControllerDMCUnkown) },
                             Enumerable.Range(0, manager.Items.Count).Select(i => manager.Items[i].GetType()).ToArray());
                // The first three codes are bus cards, each given two axes.
                Assert.True(Enumerable.Range(0, 3).All(i => manager.Items[i].EtherCATFeature.Enabled && manager.Items[i].AxisFeature.AxisNum == 2));
                Assert.Equal("XJ-8003", manager.Items[4].ControllerFeature.ModelName);
                Assert.Equal(0x7777, manager.Items[7].ControllerFeature.ModelId);
                // The code 0x7777 is not known to the manager, so it becomes
                // MotionControllerDMCUnkown, named by a prefix and the id in four hex digits.
                Assert.Equal("未知:7777", manager.Items[7].ControllerFeature.ModelName);
            }
            finally
            {
                // The finally block clears the override and rescans, so later tests find the
                // default three cards again.
                Environment.SetEnvironmentVariable("LTDMC_SIM_CARDS", null);
                manager.Close();
                manager.Init();
            }
            Assert.Equal(3, manager.Items.Count);
        }

        [Fact]
        public void PvtTableAndMove()
        {
            // The PVT mode of the PVT tab (its Forms test runs the PTT mode).
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            // The PVT table has times 0, 0.05 and 0.1, positions 0, 400 and 1000, and velocities
            // 0, 10000 and 0. Starting from 0, the axis must end at 1000.
            motion.SetPosition(3, 0);
            Assert.Equal(MotionControllerResult.Success,
                motion.PvtTable(3, new[] { 0.0, 0.05, 0.1 }, new[] { 0.0, 400.0, 1000.0 }, new[] { 0.0, 10000.0, 0.0 }));
            Assert.Equal(MotionControllerResult.Success, motion.PvtMove(new[] { 3 }));
            WaitIdle(motion, 3);
            Assert.Equal(1000, Position(motion, 3));
        }

        [Fact]
        public void LatchSourceEncoderIsSetAndReadBack()
        {
            // The high latch tab writes the source chosen in its grid (its Forms test keeps the command source).
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            // Latch 4 is set to single mode with the encoder as its source, and the source is read
            // back.
            Assert.Equal(MotionControllerResult.Success, motion.LatchSetMode(4, LatchModes.Single, PositionSources.Encoder));
            LatchModes mode = LatchModes.None;
            PositionSources source = PositionSources.None;
            Assert.Equal(MotionControllerResult.Success, motion.LatchGetMode(4, ref mode, ref source));
            Assert.Equal(PositionSources.Encoder, source);
        }

        [Fact]
        public void CanStateDisconnectedIsReadBack()
        {
            // The Forms tests read back only a connected CAN.
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            int nodes = 0;
            CANStates state = CANStates.Error;
            // Connect and then Disconnect, after which the read-back state is NoConnect rather
            // than Disconnect.
            Assert.Equal(MotionControllerResult.Success, motion.CANSetState(2, CANStates.Connect, CANBaudRates.R500K));
            Assert.Equal(MotionControllerResult.Success, motion.CANSetState(2, CANStates.Disconnect, CANBaudRates.R500K));
            Assert.Equal(MotionControllerResult.Success, motion.CANGetState(ref nodes, ref state));
            Assert.Equal(CANStates.NoConnect, state);
        }

        [Fact]
        public void HomeSpeedModeHighIsDownloadedAndUploadedBack()
        {
            // The parameter window's Forms test downloads the default low speed mode.
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            MotionControllerSetLTDMC set = (MotionControllerSetLTDMC)motion.MotionControllerSet;
            // Init followed by UploadSetting fills the settings from the card, so only entry 1
            // differs when they are downloaded.
            set.Init();
            Assert.Equal(MotionControllerResult.Success, motion.UploadSetting());
            ((HomeSpeedModes[])set.SetHomeSpeedMode.Value)[1] = HomeSpeedModes.HighSpeed;
            Assert.Equal(MotionControllerResult.Success, motion.DownloadSetting());

            // Init runs again, so the HighSpeed read afterwards can only come from the card.
            set.Init();
            Assert.Equal(MotionControllerResult.Success, motion.UploadSetting());
            Assert.Equal(HomeSpeedModes.HighSpeed, ((HomeSpeedModes[])set.SetHomeSpeedMode.Value)[1]);
        }

        [Fact]
        public void ErrorCodeLookup()
        {
            MotionControllerBase motion = Card<MotionControllerDMC3800>();
            // Every bus code from 0x3000 to 0x3FFF reads as the 0x3000 entry.
            Assert.Equal("从站错误", motion.BusGetErrorCodeDescription(0x3ABC));
        }

        [Fact]
        public void ColdResetOfTheEtherCATCardRestartsThatCardAlone()
        {
            // The main window cold-resets a selected EtherCAT card through the card, any other through
            // the manager (its Forms test selects the RTEX card).
            MotionControllerBase pulse = Card<MotionControllerDMC3800>();
            MotionControllerBase ethercat = Card<MotionControllerDMCE3032>();
            // Each card gets its own position, so the cold reset can be seen to clear the EtherCAT
            // card's 66 while the pulse card keeps 55.
            Assert.Equal(MotionControllerResult.Success, pulse.SetPosition(1, 55));
            Assert.Equal(MotionControllerResult.Success, ethercat.SetPosition(0, 66));
            Assert.Equal(MotionControllerResult.Success, ethercat.ColdReset());
            Assert.Equal(0, Position(ethercat, 0));
            Assert.Equal(55, Position(pulse, 1));
        }

        [Fact]
        public void ScanReadsTheSimulationModeBackFromTheEtherCATCard()
        {
            MotionControllerBase ethercat = Card<MotionControllerDMCE3032>();
            Assert.Equal(MotionControllerResult.Success, ethercat.EtherCATSetSimulateMode(true));
            // Init reads the mode back from the card (the Forms tests read it back only when it is off).
            ethercat.SystemFeature.SimulateMode = false;
            MotionControllerContext.Manager.Init();
            Assert.True(ethercat.SystemFeature.SimulateMode);
            // Simulation is switched off again for later tests.
            Assert.Equal(MotionControllerResult.Success, ethercat.EtherCATSetSimulateMode(false));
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
                // A valid axis logs no error. The line holds the arguments with true written as 1
                // and the return 0.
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
            // These are fifteen home mode codes. The round trip and the count of 15 distinct modes
            // show each code maps to a mode of its own.
            int[] codes = { 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 20, 21, 22, 23 };
            Assert.Equal(codes, codes.Select(n => pulse.HomeModeToInt(pulse.HomeModeFromInt(n))).ToArray());
            Assert.Equal(15, codes.Select(n => pulse.HomeModeFromInt(n)).Distinct().Count());
            Assert.Equal(1, pulse.HomeSpeedModeToInt(HomeSpeedModes.Two));
            // Actual is written as a driver code that reads back as Encoder.
            Assert.Equal(PositionSources.Encoder, pulse.PositionSourceFromInt(pulse.PositionSourceToInt(PositionSources.Actual)));
            Assert.Equal(5, pulse.PulseModeToInt(PulseModes.DoublePulseLow));
            // The RTEX card swaps the handwheel codes of the pulse cards.
            Assert.Equal(0, pulse.HandwheelModeToInt(HandwheelModes.AB));
            Assert.Equal(1, rtex.HandwheelModeToInt(HandwheelModes.AB));
            Assert.Equal(HandwheelModes.PulseDir, rtex.HandwheelModeFromInt(0));
        }
    }
}
