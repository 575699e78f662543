/*
 * Holds the settings stored in set.config under MotionContext.SetPath: output window options,
 * curve colors, the axes used as the path's X, Y and Z, a culture name, and name lists for axes
 * and input and output IO. Load and Save use the same file. Getters replace an empty color or a
 * null collection with a default, so values missing after a load still give usable results.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Drawing;
using DY.Core.Configs;
namespace Evmenex.DMCMotion.Core
{
	[Serializable]
	public class MotionConfig : ConfigBase
	{
		private String _WorkPath						= null;
		private int _OutputMaxSizeK						= 10;
		private bool _OutputFormShow					= false;
		private bool _OutputFormTopMost					= false;
		private int _OutputFormWidth					= 0;
		private int _OutputFormHeight					= 0;
		private Color _CurveBackColor					= Color.Black;
		private Color _CurveGridColor					= Color.Green;
		private Color _CurveForeColor					= Color.Yellow;
		public Color _CurveZeroColor					= Color.LightGreen;
		private Color _CurvePathColor					= Color.Red;
		private Color _CurveFeedbackPathColor           = Color.Blue;
		private Color _CurveTheoryPathColor             = Color.Green;
		private Color _CurveAxisColor					= Color.White;
		private Color _CurveCaptureColor				= Color.White;
		/// <summary>
		/// Starts empty, so GetCurveColor returns red for every index until colors are added
		/// through CurveColors.
		/// </summary>
		private List<Color> _CurveColors				= new List<Color>();
		private int _PathAxisX							= 0;
		private int _PathAxisY							= 1;
		private int _PathAxisZ							= 2;
		/// <summary>
		/// An empty culture name counts as Chinese in MotionContext.IsLanguageCN.
		/// </summary>
		private string _CultureName						= "";
		private NameCollection _AxisNames				= new NameCollection();
		private NameCollection _IOInNames				= new NameCollection();
		private NameCollection _IOOutNames				= new NameCollection();

		#region  属性定义

		public String WorkPath
		{
			get
			{
				return _WorkPath;
			}
			set
			{
				_WorkPath = value;
			}
		}

		public int OutputMaxSizeK
		{
			get
			{
				return _OutputMaxSizeK;
			}
			set
			{
				_OutputMaxSizeK = value;
			}
		}

		public bool OutputFormShow
		{
			get
			{
				return _OutputFormShow;
			}
			set
			{
				_OutputFormShow = value;
			}
		}

		public bool OutputFormTopMost
		{
			get
			{
				return _OutputFormTopMost;
			}
			set
			{
				_OutputFormTopMost = value;
			}
		}

		public int OutputFormWidth
		{
			get
			{
				return _OutputFormWidth;
			}
			set
			{
				_OutputFormWidth = value;
			}
		}

		public int OutputFormHeight
		{
			get
			{
				return _OutputFormHeight;
			}
			set
			{
				_OutputFormHeight = value;
			}
		}

		public Color CurveBackColor
		{
			get
			{
				// Color.IsEmpty holds only for the uninitialized Color.Empty, so a set color, even
				// black or Transparent, is kept. The default is stored back, so later reads skip
				// this branch.
				if ( _CurveBackColor.IsEmpty )
				{
					_CurveBackColor = Color.Black;
				}
				return _CurveBackColor;
			}
			set
			{
				_CurveBackColor = value;
			}
		}

		public Color CurveGridColor
		{
			get
			{
				if ( _CurveGridColor.IsEmpty )
				{
					_CurveGridColor = Color.Green;
				}
				return _CurveGridColor;
			}
			set
			{
				_CurveGridColor = value;
			}
		}

		public Color CurveForeColor
		{
			get
			{
				if ( _CurveForeColor.IsEmpty )
				{
					_CurveForeColor = Color.Yellow;
				}
				return _CurveForeColor;
			}
			set
			{
				_CurveForeColor = value;
			}
		}

		public Color CurveZeroColor
		{
			get
			{
				if ( _CurveZeroColor.IsEmpty )
				{
					_CurveZeroColor = Color.LightGreen;
				}
				return _CurveZeroColor;
			}
			set
			{
				_CurveZeroColor = value;
			}
		}

		public Color CurvePathColor
		{
			get
			{
				if ( _CurvePathColor.IsEmpty )
				{
					_CurvePathColor = Color.Red;
				}
				return _CurvePathColor;
			}
			set
			{
				_CurvePathColor = value;
			}
		}

		public Color CurveFeedbackPathColor
		{
			get
			{
				if ( _CurveFeedbackPathColor.IsEmpty )
				{
					_CurveFeedbackPathColor = Color.Blue;
				}
				return _CurveFeedbackPathColor;
			}
			set
			{
				_CurveFeedbackPathColor = value;
			}
		}

		public Color CurveTheoryPathColor
		{
			get
			{
				if ( _CurveTheoryPathColor.IsEmpty )
				{
					_CurveTheoryPathColor = Color.Green;
				}
				return _CurveTheoryPathColor;
			}
			set
			{
				_CurveTheoryPathColor = value;
			}
		}

		public Color CurveAxisColor
		{
			get
			{
				if ( _CurveAxisColor.IsEmpty )
				{
					_CurveAxisColor = Color.White;
				}
				return _CurveAxisColor;
			}
			set
			{
				_CurveAxisColor = value;
			}
		}

		public Color CurveCaptureColor
		{
			get
			{
				if ( _CurveCaptureColor.IsEmpty )
				{
					_CurveCaptureColor = Color.White;
				}
				return _CurveCaptureColor;
			}
			set
			{
				_CurveCaptureColor = value;
			}
		}

		public List<Color> CurveColors
		{
			get
			{
				// Recreated when null; with no setter, callers fill the returned list in place.
				if ( _CurveColors == null )
				{
					_CurveColors = new List<Color>();
				}
				return _CurveColors;
			}
		}

		/// <summary>
		/// 取得指定索引位置的颜色，若不存在这放回红色
		/// </summary>
		public Color GetCurveColor( int index )
		{
			// Reads the field directly. With three colors, index 2 gives the third color, while 3
			// or -1 gives Color.Red.
			if ( ( index >= 0 ) && ( index < _CurveColors.Count ) )
			{
				return _CurveColors[ index ];
			}
			else
			{
				return Color.Red;
			}
		}

		/// <summary>
		/// Axis numbers for the path's X, Y and Z, defaulting to 0, 1 and 2; nothing here checks
		/// them against the number of axes.
		/// </summary>
		public int PathAxisX
		{
			get
			{
				return _PathAxisX;
			}
			set
			{
				_PathAxisX = value;
			}
		}

		public int PathAxisY
		{
			get
			{
				return _PathAxisY;
			}
			set
			{
				_PathAxisY = value;
			}
		}

		public int PathAxisZ
		{
			get
			{
				return _PathAxisZ;
			}
			set
			{
				_PathAxisZ = value;
			}
		}

		public string CultureName
		{
			get
			{
				return _CultureName;
			}
			set
			{
				_CultureName = value;
			}
		}

		/// <summary>
		/// 轴名称集
		/// </summary>
		public NameCollection AxisNames
		{
			get
			{
				// Recreated if null; names are added through the returned collection, since there
				// is no setter.
				if ( _AxisNames == null )
				{
					_AxisNames = new NameCollection();
				}
				return _AxisNames;
			}
		}

		/// <summary>
		/// 输入IO名称集
		/// </summary>
		public NameCollection IOInNames
		{
			get
			{
				if ( _IOInNames == null )
				{
					_IOInNames = new NameCollection();
				}
				return _IOInNames;
			}
		}

		/// <summary>
		/// 输出IO名称集
		/// </summary>
		public NameCollection IOOutNames
		{
			get
			{
				if ( _IOOutNames == null )
				{
					_IOOutNames = new NameCollection();
				}
				return _IOOutNames;
			}
		}

		#endregion

		public static MotionConfig Load()
		{
			// The as cast gives null when the loaded object is not a MotionConfig, and
			// MotionContext then falls back to a new config.
			return ConfigBase.Load( Path.Combine( MotionContext.SetPath, "set.config" ) ) as MotionConfig;
		}

		public override bool Save()
		{
			return base.Save( Path.Combine( MotionContext.SetPath, "set.config" ) );
		}

		#region  子类

		/// <summary>
		/// List position and NameItem.Index are separate, so lookups by index go through
		/// GetItemByIndex.
		/// </summary>
		[Serializable]
		public class NameCollection : System.Collections.CollectionBase
		{
			/// <summary>
			/// 用数组形式获取指定索引处的节点
			/// </summary>
			public NameItem this[ int index ]
			{
				get
				{
					// Indexes by list position; an element that is not a NameItem comes back as
					// null.
					return this.InnerList[ index ] as NameItem;
				}
			}

			/// <summary>
			/// 添加
			/// </summary>
			public void Add( NameItem item )
			{
				this.InnerList.Add( item );
			}

			/// <summary>
			/// 移除
			/// </summary>
			public void Remove( NameItem item )
			{
				this.InnerList.Remove( item );
			}


			public void Sort()
			{
				// ArrayList.Sort calls NameItem.CompareTo, giving ascending Index order.
				this.InnerList.Sort();
			}


			public NameItem GetItemByIndex( int index )
			{
				// Matches the Index field, not the position: with one item whose Index is 3,
				// GetItemByIndex(3) returns it while this[3] is out of range. The first match wins
				// on repeated indices, and null means none.
				for ( int i = 0; i < this.Count; i++ )
				{
					NameItem item1 = this[ i ];
					if ( item1.Index == index )
					{
						return item1;
					}
				}
				return null;
			}
		}

		[Serializable]
		public class NameItem : IComparable
		{
			private int _Index	 = 0;
			private string _Name = "";

			public int Index
			{
				get
				{
					return _Index;
				}
				set
				{
					_Index = value;
				}

			}

			public string Name
			{
				get
				{
					return _Name;
				}
				set
				{
					_Name = value;
				}

			}


			#region IComparable 成员

			public int CompareTo( object obj )
			{
				NameItem item1 = obj as NameItem;
				// Index 2 against 5 gives -3, placing 2 first.
				return this._Index - item1.Index;
			}

			#endregion
		}

		#endregion
	}
}
