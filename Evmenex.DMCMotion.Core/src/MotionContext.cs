/*
 * Static access point for the motion settings and driver setup: the static constructor loads
 * MotionConfig on first use and creates a default one when loading gives null. Name lookups read
 * the config's name lists. Init must run to detect the installed driver, since DriverType stays
 * None until then.
 */
using System;
using System.Text;
using System.IO;
using System.Windows.Forms;
using System.Diagnostics;

namespace Evmenex.DMCMotion.Core
{
	public class MotionContext
	{
		public enum DriverTypes
		{
			None = 0,
			Win7_32,
			Win7_64,
			Win8_64,
			Win10_32,
			Win10_64
		}

		public static MotionConfig Config
		{
			get
			{
				return _Config;
			}
		}

		public static string WorkPath
		{
			get
			{
				return Application.StartupPath;
			}
		}


		public static string SetPath
		{
			get
			{
				string p = Path.Combine( WorkPath, "set" );
				// A failure to create the folder is ignored and the path is still returned.
				if ( !Directory.Exists( p ) )
				{
					try
					{
						Directory.CreateDirectory( p );
					}
					catch ( Exception )
					{ }
				}
				return p;
			}
		}

		public static DriverTypes DriverType
		{
			get { return _DriverType; }
		}

		public static string Version
		{
			get
			{
				return _Version;
			}
		}

		static MotionConfig _Config = null;
		static DriverTypes _DriverType = DriverTypes.None;
		static string _Version = "201711021736";

		static MotionContext()
		{

			_Config = MotionConfig.Load();
			if ( null == _Config )
			{
				_Config = new MotionConfig();
			}

		}

		/// <summary>
		/// 是否中文
		/// </summary>
		public static bool IsLanguageCN
		{
			get
			{
				// Null, empty or exactly "zh-CN" count as Chinese; "zh-TW" does not.
				return string.IsNullOrEmpty( _Config.CultureName ) || _Config.CultureName == "zh-CN";
			}
		}

		/// <summary>
		/// 获得轴名称
		/// </summary>
		public static string GetAxisName( int index )
		{
			if ( null != _Config )
			{
				MotionConfig.NameItem item = _Config.AxisNames.GetItemByIndex( index );
				if ( ( null != item ) && !string.IsNullOrEmpty( item.Name ) )
				{
					return item.Name;
				}
			}
			// With no configured non-empty name, the pattern from AppGlobal.Instance.GetString has
			// {0} replaced by the index.
			return string.Format( AppGlobal.Instance.GetString( "Evmenex.DMCMotion.Core.MotionContext_1", "轴{0}" ), index );
		}

		/// <summary>
		/// 获得输入IO名称
		/// </summary>
		public static string GetIOInName( int index )
		{
			if ( null != _Config )
			{
				MotionConfig.NameItem item = _Config.IOInNames.GetItemByIndex( index );
				if ( ( null != item ) && !string.IsNullOrEmpty( item.Name ) )
				{
					return item.Name;
				}
			}
			// Unlike axes, an unnamed IO gives an empty string.
			return "";
		}

		/// <summary>
		/// 获得输出IO名称
		/// </summary>
		public static string GetIOOutName( int index )
		{
			if ( null != _Config )
			{
				MotionConfig.NameItem item = _Config.IOOutNames.GetItemByIndex( index );
				if ( ( null != item ) && !string.IsNullOrEmpty( item.Name ) )
				{
					return item.Name;
				}
			}
			return "";
		}

		/// <summary>
		/// 获取完整设置文件路径
		/// </summary>
		public static string GetSetPath( string name )
		{
			return System.IO.Path.Combine( SetPath, name );
		}

		/// <summary>
		/// 初始化
		/// </summary>
		public static void Init()
		{
			// windrvr6.sys in the system drivers folder is checked before windrvr1230.sys.
			string driverPath = Environment.GetFolderPath( Environment.SpecialFolder.System );
			driverPath = Path.Combine( driverPath, "drivers" );
			string driverFile = Path.Combine( driverPath, "windrvr6.sys" );
			string driverFile1 = Path.Combine( driverPath, "windrvr1230.sys" );
			if ( File.Exists( driverFile ) )
			{
				FileVersionInfo info = FileVersionInfo.GetVersionInfo( driverFile );
				string v = info.FileVersion;
				string[] vs = v.Split( new char[] { '.' }, StringSplitOptions.RemoveEmptyEntries );
				// The major version is the text before the first dot: 12.0.3 gives 12 and picks
				// Win8_64 whatever the bitness, while 10.2 picks Win7 by bitness.
				if ( ( vs.Length > 0 ) && ( Convert.ToInt32( vs[ 0 ] ) >= 11 ) )
				{
					_DriverType = DriverTypes.Win8_64;
				}
				else
				{
					if ( Environment.Is64BitOperatingSystem )
					{
						_DriverType = DriverTypes.Win7_64;
					}
					else
					{
						_DriverType = DriverTypes.Win7_32;
					}
				}
			}
			else
			{
				// With neither file present, _DriverType keeps its earlier value.
				if ( File.Exists( driverFile1 ) )
				{
					if ( Environment.Is64BitOperatingSystem )
					{
						_DriverType = DriverTypes.Win10_64;
					}
					else
					{
						_DriverType = DriverTypes.Win10_32;
					}
				}
			}

		}

		public static void SetupDriver()
		{
			string app = Application.StartupPath;
			try
			{
				// Runs hidden from the startup folder and blocks until it exits; any exception is
				// swallowed.
				Process setup = new Process();
				setup.StartInfo.WorkingDirectory = app;
				setup.StartInfo.FileName = "Evmenex.DMCMotion.DriverSetup.exe";
				setup.StartInfo.Arguments = "";
				setup.StartInfo.CreateNoWindow = true;
				setup.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
				setup.Start();
				setup.WaitForExit();

			}
			catch ( Exception )
			{
			}
		}

	}
}
