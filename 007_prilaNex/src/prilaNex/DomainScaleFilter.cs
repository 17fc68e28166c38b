namespace prilaNex
{
	public class DomainScaleFilter : Filter
	{
		public int Domain = 0;
		
		public DomainScaleFilter()
		{
		}
		public DomainScaleFilter(int iDomain)
		{
			Domain = iDomain;
		}
		/// <summary>
		/// This hides Filter.Process(double[]) rather than overriding it, so a call through a
		/// Filter reference runs the base version.
		/// </summary>
		public double[] Process(double[] dInput)
		{
			setSource(dInput);
			Process();
			return dmSrc;
		}
		/// <summary>
		/// Resamples the source to Domain points. Output point i sits at source position
		/// i * (n - 1) / (Domain - 1), so the first and last values are kept and the others lie on
		/// the line between their two neighbours.
		/// </summary>
		public override double Process()
		{
			double[] dmOut = new double[Domain];
			for(int i = 0; i < Domain; i++)
			{
				double dPos = (Domain > 1) ? (double)i * (dmSrc.Length - 1) / (Domain - 1) : 0;
				int iLow = (int)dPos;
				int iHigh = System.Math.Min(iLow + 1, dmSrc.Length - 1);
				dmOut[i] = dmSrc[iLow] + (dmSrc[iHigh] - dmSrc[iLow]) * (dPos - iLow);
			}
			double dRatio = (double)Domain / dmSrc.Length;
			dmSrc = dmOut;
			return dRatio;
		}
	}
}
