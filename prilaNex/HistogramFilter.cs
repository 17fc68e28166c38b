/*
 * Partial class whose Process(double[]) loads the input with setSource, runs the parameterless
 * Process and returns dmSrc. Bins is a public setting, while BinStart and BinInterval only read
 * their private fields.
 */
#region using statements

#endregion

namespace prilaNex
{
	/// <summary>
	/// Creates a histogram from arbitrary data
	/// </summary>
	public partial class HistogramFilter : Filter
	{
		#region Properties
		
		public int Bins = 0;
		private double dmBinStart = 0.0;

		public double BinStart
		{
			get { return dmBinStart; }
		}

		private double dmBinInterval = 0.0;

		public double BinInterval
		{
			get { return dmBinInterval; }
		}

		#endregion

		#region Constructors

		public HistogramFilter() : base()
		{
		}

		public HistogramFilter(int iBins)
		{Bins = iBins;}

		#endregion

		#region Methods

		public override double[] Process(double[] dInput)
		{
			this.setSource(dInput);
			this.Process();
			return dmSrc;
		}

		#endregion
	}
}
