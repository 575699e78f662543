/*
 * Holds one shared AppGlobal instance, created when the type loads and reached through Instance.
 */
using Evmenex.DMCMotion.Util;

namespace Evmenex.DMCMotion.EtherCAT
{
    internal class AppGlobal : AppGlobalBase
    {
        static AppGlobal _Instance = new AppGlobal();

        public static AppGlobal Instance { get { return _Instance; } }
    }
}
