using System.ComponentModel;

namespace Evmenex.DMCMotion.EtherCAT.Controls.TreeList.TreeList
{
    /// <summary>
    /// Shows option settings as expandable objects in a property grid.
    /// </summary>
    public class OptionsSettingTypeConverter : ExpandableObjectConverter
    {
    }
}
