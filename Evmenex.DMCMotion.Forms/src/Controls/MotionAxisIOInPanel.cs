/*
 * Shows the input signal states of every controller axis in a grid, one row per axis and one
 * column per selected signal. Setting StatusTypes while a controller is attached calls LayoutUI,
 * which filters the fixed kTypes order into _Columns and builds the matching headers. Each
 * RefreshState call reads every axis's input status once and writes ON, OFF or -- into the cells.
 * _Columns ties each grid column back to its signal, so LayoutUI must run before RefreshState for
 * column i+1 to match _Columns[i].
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Evmenex.DMCMotion.Core;
using Evmenex.DMCMotion.Motions;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>
    /// 轴输入信号表：每轴一行，StatusTypes中的每个信号一列，有效时单元格为绿色，Start后定时刷新。
    /// </summary>
    public class MotionAxisIOInPanel : MotionAxisGridPanel
    {
        /// <summary>
        /// Combined flag value that selects the signals; None selects no signal columns.
        /// </summary>
        private MotionControllerAxisIOInStatusTypes _StatusTypes = MotionControllerAxisIOInStatusTypes.None;
        /// <summary>
        /// Signals actually shown, in column order; entry i belongs to grid column i+1, because
        /// column 0 holds the axis.
        /// </summary>
        private List<MotionControllerAxisIOInStatusTypes> _Columns = new List<MotionControllerAxisIOInStatusTypes>();

        /// <summary>
        /// 能显示的信号，按显示顺序
        /// </summary>
        private static readonly MotionControllerAxisIOInStatusTypes[] kTypes =
        {
            MotionControllerAxisIOInStatusTypes.PEL,
            MotionControllerAxisIOInStatusTypes.MEL,
            MotionControllerAxisIOInStatusTypes.ORG,
            MotionControllerAxisIOInStatusTypes.ALM,
            MotionControllerAxisIOInStatusTypes.INP,
            MotionControllerAxisIOInStatusTypes.EZ,
            MotionControllerAxisIOInStatusTypes.SLP,
            MotionControllerAxisIOInStatusTypes.SLN,
            MotionControllerAxisIOInStatusTypes.InStatusEMG,
            MotionControllerAxisIOInStatusTypes.InStatusDSTP,
        };

        public MotionAxisIOInPanel()
            : base(200)
        {
        }

        /// <summary>
        /// 要显示的信号(可组合)
        /// </summary>
        public MotionControllerAxisIOInStatusTypes StatusTypes
        {
            get { return _StatusTypes; }
            set
            {
                // Without a controller the value is only stored, and no columns are rebuilt here.
                _StatusTypes = value;
                if (_Motion != null)
                    LayoutUI();
            }
        }

        protected override void LayoutUI()
        {
            _Columns.Clear();
            List<string> headers = new List<string>();
            foreach (MotionControllerAxisIOInStatusTypes type in kTypes)
            {
                // A type is kept only when all of its bits are set in _StatusTypes. For example,
                // StatusTypes = ORG | PEL gives columns PEL then ORG, because the order comes from
                // kTypes and not from the flag value.
                if ((_StatusTypes & type) != type)
                    continue;
                _Columns.Add(type);
                headers.Add(TypeToString(type));
            }
            // Headers are passed in _Columns order, so header k and _Columns[k] describe the same
            // column.
            LayoutGrid(AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_1", "轴"), 50, headers, 50);
        }

        /// <summary>
        /// Header text for each signal; EZ is returned literally without a lookup, and any type
        /// outside the switch falls back to its enum name.
        /// </summary>
        private static string TypeToString(MotionControllerAxisIOInStatusTypes type)
        {
            switch (type)
            {
                case MotionControllerAxisIOInStatusTypes.PEL:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_2", "正限位");
                case MotionControllerAxisIOInStatusTypes.MEL:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_3", "负限位");
                case MotionControllerAxisIOInStatusTypes.ORG:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_4", "原点");
                case MotionControllerAxisIOInStatusTypes.ALM:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_5", "报警");
                case MotionControllerAxisIOInStatusTypes.INP:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_6", "到位");
                case MotionControllerAxisIOInStatusTypes.EZ:
                    return "EZ";
                case MotionControllerAxisIOInStatusTypes.SLP:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_7", "正减速");
                case MotionControllerAxisIOInStatusTypes.SLN:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_8", "负减速");
                case MotionControllerAxisIOInStatusTypes.InStatusEMG:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_9", "急停");
                case MotionControllerAxisIOInStatusTypes.InStatusDSTP:
                    return AppGlobal.Instance.GetString("Evmenex.DMCMotion.Forms.Controls.MotionAxisIOInPanel_10", "减速停止");
            }
            return type.ToString();
        }

        /// <summary>
        /// Maps a signal type to the matching field of the status just read; PEL and MEL read the
        /// ELP and ELN fields, and an unlisted type reads as false, so it shows OFF.
        /// </summary>
        private static bool GetStatus(MotionControllerBase.AxisIOInStatus status, MotionControllerAxisIOInStatusTypes type)
        {
            switch (type)
            {
                case MotionControllerAxisIOInStatusTypes.PEL:
                    return status.ELP;
                case MotionControllerAxisIOInStatusTypes.MEL:
                    return status.ELN;
                case MotionControllerAxisIOInStatusTypes.ORG:
                    return status.ORG;
                case MotionControllerAxisIOInStatusTypes.ALM:
                    return status.ALM;
                case MotionControllerAxisIOInStatusTypes.INP:
                    return status.INP;
                case MotionControllerAxisIOInStatusTypes.EZ:
                    return status.EZ;
                case MotionControllerAxisIOInStatusTypes.SLP:
                    return status.SLP;
                case MotionControllerAxisIOInStatusTypes.SLN:
                    return status.SLN;
                case MotionControllerAxisIOInStatusTypes.InStatusEMG:
                    return status.EMG;
                case MotionControllerAxisIOInStatusTypes.InStatusDSTP:
                    return status.DSTP;
            }
            return false;
        }

        /// <summary>
        /// 读一次所有轴的输入信号并显示
        /// </summary>
        protected override void RefreshState()
        {
            // With no controller, or a disconnected one, the cells keep their last values.
            if (_Motion == null || !_Motion.IsConnected)
                return;

            // Uses the smaller of the card's axis count and the grid's row count so Rows[axis]
            // stays in range. For example, 8 axes and 4 rows refresh only axes 0 to 3.
            int axisnum = Math.Min(_Motion.AxisFeature.AxisNum, dataGridView1.Rows.Count);
            for (int axis = 0; axis < axisnum; axis++)
            {
                MotionControllerBase.AxisIOInStatus status = new MotionControllerBase.AxisIOInStatus();
                // A failed read marks every signal cell of that axis as --.
                bool ok = _Motion.ReadAxisIOIn(axis, status) == MotionControllerResult.Success;
                for (int i = 0; i < _Columns.Count; i++)
                {
                    DataGridViewCell cell = dataGridView1.Rows[axis].Cells[i + 1];
                    bool on = ok && GetStatus(status, _Columns[i]);
                    // A successful read with the signal set gives ON on green, and with it clear
                    // gives OFF. A failed read gives -- on the window background, because on is
                    // then false.
                    string txt = ok ? (on ? "ON" : "OFF") : "--";
                    // A cell is written only when its text changes; the background is set in the
                    // same branch, which stays consistent because the text alone determines the
                    // colour.
                    if (!object.Equals(cell.Value, txt))
                    {
                        cell.Value = txt;
                        cell.Style.BackColor = on ? Color.LimeGreen : SystemColors.Window;
                    }
                }
            }
        }
    }
}
