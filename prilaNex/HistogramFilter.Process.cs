#region using statements

using telbeLor;
#endregion

namespace prilaNex
{
	public partial class HistogramFilter
	{
		#region Methods

		/// <summary>
		/// Counts the source into Bins equal bins from its minimum to its maximum, the maximum in
		/// the last bin, and leaves the counts as the result.
		/// </summary>
		public override double Process()
		{
			double dMin = 0.0, dMax = 0.0;
			double[] dmCounts = new double[Bins];
			int iLength = dmSrc.Length;

			Basic.Range(dmSrc, ref dMin, ref dMax);
			dmBinStart = dMin;
			dmBinInterval = (dMax - dMin) / Bins;

			foreach(double dValue in dmSrc)
			{
				// All values equal give an interval of 0, and they all fall in the first bin.
				int iBin = (dmBinInterval == 0) ? 0 : (int)((dValue - dMin) / dmBinInterval);
				if (iBin >= Bins) iBin = Bins - 1;
				dmCounts[iBin]++;
			}
			dmSrc = dmCounts;
			return (double)Bins / iLength;
		}

		#endregion
	}
}
