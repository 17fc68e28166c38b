#region using statements

using System;
#endregion

namespace prilaNex
{
	/// <summary>
	/// Gamma filter used to apply exponential relationships in arrays.
	/// </summary>
	public class GammaFilter : OneToOneFilter
	{
		#region Properties
		
		public int Resolution = 256;
		public double Gamma = 1.0;

		#endregion

		#region Constructors

		public GammaFilter()
		{
		}

		public GammaFilter(double dGamma)
		{ Gamma = dGamma; }

		#endregion

		#region Public Methods

		public override double[] Process(double[] dInput)
		{
			this.setSource(dInput);
			this.Process();
			return dmSrc;
		}
		
		/// <summary>
		/// Process the data stream through a gamma filter that will apply the specified gamma
		/// factor to the result
		/// </summary>
		public override unsafe double Process()
		{
			int i;
			// Values are normalised to 0..Resolution-1, so for the default 256 a value of 255 maps
			// to itself for any Gamma.
			double dRes = Resolution - 1;

			fixed(double *pSrc = &dmSrc[0])
			{
				double *pSrc2 = pSrc;
				for(i=0;i<dmSrc.Length;i++)
				{
					*pSrc2 = dRes * Math.Pow((*pSrc2 / dRes), (1.0 / Gamma));
					pSrc2++;
				}
			}

			return 1.0;
		}

		#endregion
	}
}
