/*
 * Text box for an unsigned number: Value parses the text as decimal, or as hexadecimal when it
 * starts with "0x" or HexMode is on, falls back to MinValue when parsing fails, clamps to
 * MinValue..MaxValue, and writes the result back in the current format. Changing HexMode or
 * leaving the box rewrites the text through that same read-and-write round trip.
 */
using System;
using System.Globalization;
using System.Windows.Forms;

namespace Evmenex.DMCMotion.EtherCAT.Controls
{
    /// <summary>
    /// 数值输入框: decimal, or "0x…" hexadecimal when HexMode; the value is clamped to
    /// MinValue..MaxValue.
    /// </summary>
    public class HexEditTextBox : TextBox
    {
        private bool _HexMode = false;

        public bool HexMode
        {
            get { return _HexMode; }
            set
            {
                // Reads the value under the old mode before switching: with text "10", turning
                // HexMode on reads 10 and shows "0xA", whereas switching first would read "10" as
                // hex 16.
                ulong v = Value;
                _HexMode = value;
                Value = v;
            }
        }

        public ulong MinValue { get; set; } = 0;

        public ulong MaxValue { get; set; } = UInt32.MaxValue;

        /// <summary>
        /// The typed value; text that does not parse reads as MinValue.
        /// </summary>
        public ulong Value
        {
            get
            {
                ulong v;
                if (!TryParse(this.Text, out v))
                {
                    v = MinValue;
                }
                return Clamp(v);
            }
            set
            {
                ulong v = Clamp(value);
                this.Text = _HexMode ? string.Format("0x{0:X}", v) : v.ToString(CultureInfo.InvariantCulture);
            }
        }

        private ulong Clamp(ulong v)
        {
            if (v < MinValue) return MinValue;
            if (v > MaxValue) return MaxValue;
            return v;
        }

        /// <summary>
        /// A "0x" prefix means hex in either mode, while bare digits are hex only in HexMode; with
        /// HexMode off, "1A" fails to parse and Value reads as MinValue.
        /// </summary>
        private bool TryParse(string text, out ulong v)
        {
            text = (text ?? "").Trim();
            if (text.StartsWith("0x", StringComparison.OrdinalIgnoreCase))
            {
                return ulong.TryParse(text.Substring(2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out v);
            }
            if (_HexMode)
            {
                return ulong.TryParse(text, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out v);
            }
            return ulong.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out v);
        }

        protected override void OnLeave(EventArgs e)
        {
            // Shows the clamped value in the current format once editing ends.
            Value = Value;
            base.OnLeave(e);
        }
    }
}
