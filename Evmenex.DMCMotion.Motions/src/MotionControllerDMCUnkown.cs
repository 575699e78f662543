namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// Card of a type code the manager does not know. The manager sets ModelId and ModelName
    /// afterwards; the card keeps the LTDMC defaults and the common settings.
    /// </summary>
    public class MotionControllerDMCUnkown : MotionControllerLTDMC
    {
        public MotionControllerDMCUnkown(int id)
            : base(id)
        {
            ControllerFeature.ModelGuid = "";
            ControllerFeature.Appearance = global::Evmenex.DMCMotion.Motions.Properties.Resources.DMC3800;
            AxisFeature.AxisNum = 8;
            MotionControllerSet = new MotionControllerSetLTDMC(this);
        }
    }
}
