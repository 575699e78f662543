/*
 * Serializable settings for one position-compare point: per-axis directions and positions, the
 * action to take, and output settings for bus cards. The two arrays are created with two entries
 * each and have no setters, so callers edit their elements in place rather than replace them.
 */
using System;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 比较点
    /// </summary>
    [Serializable]
    public class CompareItem
    {
        /// <summary>
        /// Index i of _CmpMode pairs with index i of _CmpPos. Both default to two axes, each
        /// comparing greater-or-equal against position 0.
        /// </summary>
        private bool[] _CmpMode = new bool[] { true, true };
        private double[] _CmpPos = new double[] { 0, 0 };
        /// <summary>
        /// Defaults: no action, with parameter, output port and cycle count all 0 and State false.
        /// </summary>
        private CompareActions _CmpAct = CompareActions.None;
        private int _CmpActParam = 0;
        private int _IO = 0;
        private bool _State = false;
        private int _Cycle = 0;

        /// <summary>
        /// 比较方向，每个比较轴一项：true 为大于等于，false 为小于等于
        /// </summary>
        public bool[] CmpMode
        {
            get { return _CmpMode; }
        }

        /// <summary>
        /// 比较位置，每个比较轴一项
        /// </summary>
        public double[] CmpPos
        {
            get { return _CmpPos; }
        }

        /// <summary>
        /// 比较动作
        /// </summary>
        public CompareActions CmpAct
        {
            get { return _CmpAct; }
            set { _CmpAct = value; }
        }

        /// <summary>
        /// 比较动作参数（轴号或输出口号）
        /// </summary>
        public int CmpActParam
        {
            get { return _CmpActParam; }
            set { _CmpActParam = value; }
        }

        /// <summary>
        /// 输出口号（总线卡）
        /// </summary>
        public int IO
        {
            get { return _IO; }
            set { _IO = value; }
        }

        /// <summary>
        /// 输出电平（总线卡）：true 为断开，false 为导通
        /// </summary>
        public bool State
        {
            get { return _State; }
            set { _State = value; }
        }

        /// <summary>
        /// 输出翻转前的周期数（总线卡），0 为不翻转
        /// </summary>
        public int Cycle
        {
            get { return _Cycle; }
            set { _Cycle = value; }
        }
    }
}
