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
		/// Resamples the source to Domain points. A shrink (Domain smaller than the source's n
		/// points) makes output point i the mean of the source points i * n / Domain up to, not
		/// including, (i + 1) * n / Domain, so the series keeps its mean. Otherwise output point i
		/// sits at source position i * (n - 1) / (Domain - 1), so the first and last values are
		/// kept and the others lie on the line between their two neighbours.
		/// </summary>
		public override double Process()
		{
			double[] dmOut = new double[Domain];
			for(int i = 0; i < Domain; i++)
			{
				if (Domain < dmSrc.Length)
				{
					int iFrom = i * dmSrc.Length / Domain, iTo = (i + 1) * dmSrc.Length / Domain;
					for(int j = iFrom; j < iTo; j++)
						dmOut[i] += dmSrc[j] / (iTo - iFrom);
					continue;
				}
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
