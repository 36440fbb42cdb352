/*
 * Value-type bundle of six settings: a decor on/off flag, a log flag and four doubles. The
 * constructor fills them in one step and plain properties read them back.
 */
using System.Windows.Forms;
namespace SolvoTro.IxsaVex.Charting
{
	#region AxisDecorRules Struct
	/// <summary>
	/// Being a struct, it is copied on assignment and when passed by value, so setting a property
	/// on a copy leaves the original unchanged.
	/// </summary>
	public struct AxisDecorRules
	{
		private bool propDoDecor;
		public bool DoDecor 
		{
			get {return propDoDecor;}
			set {propDoDecor = value;}
		}
		
		private bool propIsLog;
		public bool IsLog 
		{
			get {return propIsLog;}
			set {propIsLog = value;}
		}

		private double propFirstDataPoint;
		public double FirstDataPoint
		{
			get {return propFirstDataPoint;}
			set {propFirstDataPoint = value;}
		}

		private double propFirst;
		public double First 
		{
			get {return propFirst;}
			set {propFirst = value;}
		}

		private double propInterval;
		public double Interval 
		{
			get {return propInterval;}
			set {propInterval = value;}
		}

		private double propCutoff;
		public double Cutoff 
		{
			get {return propCutoff;}
			set {propCutoff = value;}
		}

		#region Constructor
		public AxisDecorRules(bool bDoDecor, bool bIsLog, double firstDataPoint, double first, double interval, double cutoff)
		{
			propDoDecor = bDoDecor;
			propIsLog = bIsLog;
			propFirstDataPoint = firstDataPoint;
			propFirst = first;
			propInterval = interval;
			propCutoff = cutoff;
		}
		#endregion
	}
	#endregion  // AxisDecorRules
}
