namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// Network motion controller found through the second board init routine. It keeps the LTDMC
    /// defaults and the common settings.
    /// </summary>
    public class MotionControllerDMC8801 : MotionControllerLTDMC
    {
        public MotionControllerDMC8801(int id)
            : base(id)
        {
            //基本
            ControllerFeature.ModelGuid = "";
            ControllerFeature.ModelName = "DMC8801";
            ControllerFeature.ModelId = 0x8801;
            ControllerFeature.Appearance = global::Evmenex.DMCMotion.Motions.Properties.Resources.DMC3800;
            AxisFeature.AxisNum = 8;
            //Set
            MotionControllerSet = new MotionControllerSetLTDMC(this);
        }
    }
}
