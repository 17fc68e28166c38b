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
	}
}
