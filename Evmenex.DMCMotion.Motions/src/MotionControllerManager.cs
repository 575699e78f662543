/*
 * Finds the cards that the LTDMC client reports and keeps one MotionControllerBase per card in
 * Items. Init initialises the board and reads the card list. For each card it reuses a controller
 * already held for the same type and id, or builds one from the type code. It then refreshes the
 * IO counts, calls the controller's Init and finally swaps the collection for the new list.
 * Controllers created here forward ConnectError to the manager's own event. Close and Reset mark
 * every held controller disconnected before calling the board-level function and logging its
 * return code.
 */
using System;
using System.Collections.Generic;
using DY.Core.Util;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// 运动控制卡管理器
    /// </summary>
    public class MotionControllerManager
    {
        #region 事件

        /// <summary>
        /// Raised through OnConnectStateChanged, with the controller as sender and also wrapped in
        /// MotionControllerEventArgs.
        /// </summary>
        public event EventHandler ConnectStateChanged;

        protected void OnConnectStateChanged(MotionControllerBase motion)
        {
            if (ConnectStateChanged != null)
            {
                ConnectStateChanged(motion, new MotionControllerEventArgs(motion));
            }
        }

        /// <summary>
        /// Raised with the controller as sender and null event args, so handlers must take the
        /// controller from sender rather than from e.
        /// </summary>
        public event EventHandler ConnectError;

        protected void OnConnectError(MotionControllerBase motion)
        {
            if (ConnectError != null)
            {
                ConnectError(motion, null);
            }
        }
        #endregion

        private bool _IsFreeze = false;
        /// <summary>
        /// 获取或设置冻结
        /// </summary>
        public bool IsFreeze
        {
            get { return _IsFreeze; }
            set { _IsFreeze = value; }
        }

        /// <summary>
        /// Rebuilt by every Init call, which clears it and refills it from the scan, so a
        /// controller absent from the latest card list disappears.
        /// </summary>
        private MotionControllerCollection _Items = new MotionControllerCollection();
        /// <summary>
        /// 获取集合列表
        /// </summary>
        public MotionControllerCollection Items
        {
            get { return _Items; }
        }

        /// <summary>
        /// Internal, so only code in this assembly can create a manager.
        /// </summary>
        internal MotionControllerManager()
        {

        }

        /// <summary>
        /// 初始化
        /// </summary>
        public void Init()
        {
            // Collects the controllers found in this scan. It replaces Items at the end even if it
            // stays empty.
            List<MotionControllerBase> list = new List<MotionControllerBase>();

            bool result = false;

            result = MotionClientLTDMC.BoardInit();
            // If board initialisation fails, nothing is scanned, and the empty list still clears
            // Items below.
            if (result)
            {
                int CardNums = 0;
                uint[] CardTypes = null;
                ushort[] CardIds = null;

                // Fills a count and two arrays that the loop indexes in parallel, one entry per
                // card.
                result = MotionClientLTDMC.GetCardList(ref CardNums, ref CardTypes, ref CardIds);
                if (result)
                {
                    for (int i = 0; i < CardNums; i++)
                    {
                        int cardType = (int)CardTypes[i];
                        // Keeps the low 20 bits of the type, so 0x123032 becomes 0x23032, which
                        // the switch maps to DMC-R3032.
                        cardType &= 0xFFFFF;        //去掉高位
                        int cardId = (int)CardIds[i];

                        //查找已经创建的
                        MotionControllerBase contr = _Items.GetItem(cardType, cardId);
                        // Only a controller not already held is constructed and subscribed. Reused
                        // ones keep their existing subscription, so a rescan does not attach the
                        // handler twice.
                        if (contr == null)
                        {
                            #region 按卡类型创建
                            switch (cardType)
                            {
                                case 0x2032:        //8242
                                    contr = new MotionControllerDMCE2032(cardId);
                                    break;
                                // Codes 0x3016 and 0x3032 share one class, and 0x13032 further
                                // down maps to it too.
                                case 0x3016:        //12310
                                case 0x3032:        //12338
                                    contr = new MotionControllerDMCE3032(cardId);
                                    break;
                                case 0x3400:        //13312
                                    contr = new MotionControllerDMC3400(cardId);
                                    break;
                                case 0x3410:        //13328
                                    contr = new MotionControllerDMC3410(cardId);
                                    break;
                                case 0x3600:        //13824
                                    contr = new MotionControllerDMC3600(cardId);
                                    break;
                                case 0x3800:        //14336
                                    contr = new MotionControllerDMC3800(cardId);
                                    break;
                                case 0x3C00:        //15360
                                    contr = new MotionControllerDMC3C00(cardId);
                                    break;
                                // Reuses the DMC3C00 class, then overwrites ModelName after
                                // construction so the card shows as XJ-8003.
                                case 0x8003:        //32771
                                    contr = new MotionControllerDMC3C00(cardId);
                                    contr.ControllerFeature.ModelName = "XJ-8003";
                                    break;
                                case 0x5400:        //21504
                                    contr = new MotionControllerDMC5400(cardId);
                                    break;
                                case 0x5600:        //22016
                                    contr = new MotionControllerDMC5600(cardId);
                                    break;
                                case 0x5800:        //22528
                                    contr = new MotionControllerDMC5800(cardId);
                                    break;
                                case 0x5C00:        //23552
                                    contr = new MotionControllerDMC5C00(cardId);
                                    break;
                                case 0x13032:       //77874
                                    contr = new MotionControllerDMCE3032(cardId);
                                    break;
                                case 0x5016:        //20502
                                    contr = new MotionControllerDMCE5016(cardId);
                                    break;
                                case 0x8801:      //34817
                                    contr = new MotionControllerDMC8801(cardId);
                                    break;
                                case 0x23032:       //143410
                                    contr = new MotionControllerDMCR3032(cardId);
                                    break;
                                case 0x25032:       //151602
                                    contr = new MotionControllerDMCR5032(cardId);
                                    break;
                                // These labels take enum values. C# rejects duplicate case labels,
                                // so they cannot coincide with the hex codes above.
                                case (int)MotionControllerType.DMC2420:
                                    contr = new MotionControllerDMC2420(cardId);
                                    break;
                                case (int)MotionControllerType.DMC2421:
                                    contr = new MotionControllerDMC2421(cardId);
                                    break;
                                // Unrecognised types still get a controller. ModelId keeps the
                                // masked code, and the name shows it in hex padded to at least
                                // four digits, so 0x12 appears as 0012 after the prefix.
                                default:
                                    contr = new MotionControllerDMCUnkown(cardId);
                                    contr.ControllerFeature.ModelId = cardType;
                                    contr.ControllerFeature.ModelName = string.Format("未知:{0}", cardType.ToString("X4"));
                                    break;
                            }
                            if (contr != null)
                            {
                                // Routes the controller's ConnectError through
                                // motion_ConnectError, which re-raises it on the manager.
                                contr.ConnectError += new EventHandler(motion_ConnectError);
                            }
                            #endregion
                        }
                        if (contr != null)
                        {
                            // New and reused controllers alike are marked connected before their
                            // IO counts are read and Init runs.
                            contr.IsConnected = true;

                            #region 读取卡本身特性
                            int ioin = 0, ioout = 0, localioinnum = 0, localiooutnum = 0;
                            MotionControllerResult busr = MotionControllerResult.NoSupport;
                            // GetIONum is asked only if BusGetIONum returns Success. Any other
                            // result leaves the configured IO counts as they were.
                            busr = contr.BusGetIONum(ref localioinnum, ref localiooutnum);
                            if (busr == MotionControllerResult.Success)
                            {
                                busr = contr.GetIONum(ref ioin, ref ioout);
                                if (busr == MotionControllerResult.Success)
                                {
                                    int intIoin = ioin;
                                    int intIoout = ioout;

                                    // Negative counts are ignored value by value. A reading of -1
                                    // inputs and 16 outputs keeps both old input figures and sets
                                    // both output figures to 16.
                                    if (intIoin >= 0) contr.IOFeature.InNum = intIoin;
                                    if (intIoout >= 0) contr.IOFeature.OutNum = intIoout;
                                    if (intIoin >= 0) contr.ControllerFeature.LocalIOInNum = intIoin;
                                    if (intIoout >= 0) contr.ControllerFeature.LocalIOOutNum = intIoout;
                                }
                            }
                            #endregion

                            // Runs after the IO counts are refreshed, so the controller's Init
                            // sees the values read from the card.
                            contr.Init();
                            list.Add(contr);
                        }

                    }
                }
                else
                {
                }
            }
            // Runs whether or not the board and card list calls succeeded, so either failing
            // leaves Items empty.
            _Items.Clear();
            _Items.Add(list);
            if (AppUtil.CheckRunInVS())
            {
                if (_Items.Count < 1)
                {
                }
            }
        }

        void motion_ConnectError(object sender, EventArgs e)
        {
            // Re-raises the error on the manager. If sender is not a MotionControllerBase, the as
            // cast passes null on.
            this.OnConnectError(sender as MotionControllerBase);
        }

        /// <summary>
        /// 关闭
        /// </summary>
        public void Close()
        {
            // Flags are cleared before the native close, so the controllers read as disconnected
            // even when the close returns an error.
            for (int i = 0; i < _Items.Count; i++)
            {
                _Items[i].IsConnected = false;
            }
            short result = LTDMC.dmc_board_close();
            // The second argument is true when the native call returned non-zero, marking the
            // message as an error.
            MotionControllerContext.OutputMessage(string.Format("dmc_board_close()={0}", result), result != 0);
        }

        /// <summary>
        /// 复位
        /// </summary>
        public void Reset()
        {
            for (int i = 0; i < _Items.Count; i++)
            {
                _Items[i].IsConnected = false;
            }
            // Follows the same pattern as Close: flags are cleared first, then the board reset
            // result is logged, with non-zero counting as an error.
            short result = LTDMC.dmc_board_reset();
            MotionControllerContext.OutputMessage(string.Format("dmc_board_reset()={0}", result), result != 0);
        }

        /// <summary>
        /// 复位
        /// </summary>
        public void OrginReset()
        {
            // Unlike Close and Reset, this leaves IsConnected untouched on every controller.
            short result = LTDMC.dmc_original_reset(0);
            MotionControllerContext.OutputMessage(string.Format("dmc_original_reset()={0}", result), result != 0);
        }
    }
}
