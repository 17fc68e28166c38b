/*
 * Applies a taper chosen by Window to the data. Each value's distance from the array mean is
 * scaled by a weight computed for its position and then added back to the mean, so the ends are
 * pulled toward the mean. Positions map onto an argument that runs from -1 at the first value to
 * +1 at the last.
 */
#region using statements

using System;
#endregion

namespace prilaNex
{
	/// <summary>
	/// Apply windowing functions to arrays of data.  Default windowing function is the Hann.
	/// This is a common filter to apply to a time series before performing a FFT in order to
	/// reduce sidelobes and distortions in the result
	/// </summary>
	public class WindowFilter : OneToOneFilter
	{	
		#region Properties
		
		public eWindow Window = eWindow.Hann;
		/// <summary>
		/// Width factor used only by the Gaussian case; larger values make the weight curve
		/// narrower.
		/// </summary>
		public double Gaussian = 2.0;

		#endregion

		#region Constructors
		
		public WindowFilter()
		{
		}

		public WindowFilter(eWindow oWindow)
		{ Window = oWindow; }

		public WindowFilter(double dGaussian)
		{ Gaussian = dGaussian; Window = eWindow.Gaussian; }

		#endregion

		#region Methods

		public override double[] Process(double[] dInput)
		{
			this.setSource(dInput);
			this.Process();
			return dmSrc;
		}

		public override unsafe double Process()
		{
			int i;
			double *pSrc;
			double dTime = 0.0;
			double dArgument;
			// dStep is 2/(Length - 1), so for 5 values the arguments are -1, -0.5, 0, 0.5 and 1.
			double dStep = 1.0 / (dmSrc.Length - 1) * 2.0;
			double dAvg = telbeLor.Basic.Average(dmSrc);

			fixed(double *pA = &dmSrc[0])
			{
				pSrc = pA;
				for(i=0;i<dmSrc.Length;i++)
				{	
					dArgument = i * dStep - 1.0;

					switch (Window)
					{
						case eWindow.Rectangle:		
							dTime = 1.0; break;
						case eWindow.Bartlett :
							if (dArgument < 0)
								dTime = dArgument + 1;
							if (dArgument > 0)
								dTime = 1 - dArgument;
							if (dArgument == 0)
								dTime = 1.0;
							break;
						case eWindow.Blackman :		
							dTime = 0.42 + 0.5 * Math.Cos(Math.PI * dArgument)
								+ 0.08 * Math.Cos(2.0 * Math.PI * dArgument);
							break;
						case eWindow.Gaussian :		
							dTime = Math.Pow(Math.E, -0.5 * Math.Pow(Gaussian * dArgument, 2.0));
							break;
						case eWindow.Hamming :		
							dTime = 0.54 + 0.46 * Math.Cos(Math.PI * dArgument);
							break;
						case eWindow.Hann :			
							dTime = Math.Pow(Math.Cos(Math.PI * dArgument / 2.0), 2.0);
							break;
						case eWindow.Welch :		
							dTime = 1.0 - dArgument * dArgument;
							break;
					}
					*pSrc = dTime * (*pSrc - dAvg) + dAvg;
					pSrc++;
				}
			}

			return 1.0;
		}
		#endregion
	}

	public enum eWindow {Rectangle, Hann,  Blackman, Bartlett, Hamming, Gaussian, Welch}
}
