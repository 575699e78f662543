/*
 * Base class for the objects shown in a property set panel; it holds one header name per axis or
 * channel index, which subclasses fill in and which stays null until set.
 */
using Evmenex.DMCMotion.Motions;
using System.Windows.Forms;
using System.Drawing.Design;

namespace Evmenex.DMCMotion.Forms.Controls
{
    /// <summary>属性数据接口
    /// </summary>
    public class PropertyDataBase
    {
        /// <summary>初始化
        /// </summary>
        public PropertyDataBase()
        {
        }

        /// <summary>
        /// Null until a subclass assigns it; the subclasses in these forms size it to their axis or
        /// DA channel count.
        /// </summary>
        private string[] _ColumnNames = null;
        /// <summary>每行的命名
        /// </summary>
        public string[] ColumnNames
        {
            get { return _ColumnNames; }
            set { _ColumnNames = value; }
        }
    }
}
