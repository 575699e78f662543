/*
 * Holds the single shared AppGlobal instance, created once when the type first loads.
 */
using Evmenex.DMCMotion.Util;
namespace Evmenex.DMCMotion.Core
{
	internal class AppGlobal : AppGlobalBase
	{
		private static AppGlobal _Instance = new AppGlobal();

		public static AppGlobal Instance
		{
			get
			{
				return _Instance;
			}
		}

		public AppGlobal()
		{

		}
	}
}
