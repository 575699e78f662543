/*
 * Holds text layout settings (alignment, fore and back color, padding) and converts the alignment
 * into TextFormatFlags for drawing text. The copy constructor copies all four fields. Each
 * DefaultValue attribute matches its field initializer, so a designer sees a fresh instance as
 * holding defaults.
 */
using System.Windows.Forms;
using System.Security.Permissions;
using System.Linq.Expressions;
using System.Drawing;

namespace Evmenex.DMCMotion.EtherCAT.Controls.TreeList.TreeList
{
    /// <summary>
    /// Names OptionsSettingTypeConverter as the converter used when this type is edited or
    /// serialized as a property.
    /// </summary>
    [System.ComponentModel.TypeConverter(typeof(OptionsSettingTypeConverter))]
    public class TextFormatting
    {
        #region Constructors

        /// <summary>
        /// Starts at MiddleLeft, ControlText, Transparent and zero padding, from the field
        /// initializers.
        /// </summary>
        public TextFormatting()
        {
        }

        /// <summary>
        /// All four fields are value types (an enum and structs), so the copy shares no state with
        /// aCopy; a null aCopy throws NullReferenceException.
        /// </summary>
        public TextFormatting(TextFormatting aCopy)
        {
            m_alignment = aCopy.m_alignment;
            m_foreColor = aCopy.m_foreColor;
            m_backColor = aCopy.m_backColor;
            m_padding = aCopy.m_padding;
        }

        #endregion

        #region Methods (1) 

        // Public Methods (1) 

        public TextFormatFlags GetFormattingFlags()
        {
            // Maps each of the nine alignments to flags, e.g. MiddleRight gives Right |
            // VerticalCenter. TopLeft, and any value outside the nine, give Default, which draws
            // at the top left.
            var result = TextFormatFlags.Default;
            switch (TextAlignment)
            {
                case ContentAlignment.TopLeft: result = TextFormatFlags.Default; break;
                case ContentAlignment.TopCenter: result = TextFormatFlags.HorizontalCenter; break;
                case ContentAlignment.TopRight: result = TextFormatFlags.Right; break;
                case ContentAlignment.MiddleLeft: result = TextFormatFlags.VerticalCenter; break;
                case ContentAlignment.MiddleCenter: result = TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter; break;
                case ContentAlignment.MiddleRight: result = TextFormatFlags.Right | TextFormatFlags.VerticalCenter; break;
                case ContentAlignment.BottomLeft: result = TextFormatFlags.Bottom; break;
                case ContentAlignment.BottomCenter: result = TextFormatFlags.Bottom | TextFormatFlags.HorizontalCenter; break;
                case ContentAlignment.BottomRight: result = TextFormatFlags.Bottom | TextFormatFlags.Right; break;
            }
            return result;

        } // GetFormattingFlags() 

        #endregion

        #region Properties (4) 

        // Public Properties (4) 

        [System.ComponentModel.DefaultValue(typeof(Padding), "0,0,0,0")]
        public Padding Padding
        {
            get { return this.m_padding; }
            set { this.m_padding = value; }
        }

        /// <summary>
        /// Affects only designer serialization and reset; the actual starting value comes from the
        /// field initializer.
        /// </summary>
        [System.ComponentModel.DefaultValue(typeof(ContentAlignment), "MiddleLeft")]
        public ContentAlignment TextAlignment
        {
            get { return this.m_alignment; }
            set { this.m_alignment = value; }
        }

        /// <summary>
        /// The default is given by name and parsed by the Color converter, matching
        /// SystemColors.ControlText in the field initializer.
        /// </summary>
        [System.ComponentModel.DefaultValue(typeof(Color), "ControlText")]
        public Color ForeColor
        {
            get { return this.m_foreColor; }
            set { this.m_foreColor = value; }
        }

        [System.ComponentModel.DefaultValue(typeof(Color), "Transparent")]
        public Color BackColor
        {
            get { return this.m_backColor; }
            set { this.m_backColor = value; }
        }

        #endregion

        #region Fields (4) 

        private ContentAlignment m_alignment = ContentAlignment.MiddleLeft;
        private Color m_foreColor = SystemColors.ControlText;
        private Color m_backColor = Color.Transparent;
        private Padding m_padding = new Padding(0, 0, 0, 0);

        #endregion
    }

}
