// Stand-in for small DY.Core helpers: byte conversion and the "running inside Visual Studio" probe.
using System;
using System.Diagnostics;

namespace DY.Core
{
    public static class DataConvertor
    {
        /// <summary>Four bytes in the machine's (little-endian) order to a float.</summary>
        public static float BytesToFloat(byte[] bytes)
        {
            return BitConverter.ToSingle(bytes, 0);
        }
    }
}

namespace DY.Core.Util
{
    public static class AppUtil
    {
        /// <summary>True when the process runs under the Visual Studio host or a debugger.</summary>
        public static bool CheckRunInVS()
        {
            return Debugger.IsAttached || Process.GetCurrentProcess().ProcessName.EndsWith(".vshost", StringComparison.OrdinalIgnoreCase);
        }
    }
}
