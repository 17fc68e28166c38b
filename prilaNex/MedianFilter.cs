#region using statements

using System;
using telbeLor;
#endregion

namespace prilaNex
{
	/// <summary>
	/// Median filter class implementation.  Medians an array of data using a windowed median.
	/// This filter is a good source of data smoothing when the data is randomly placed areas of 
	/// very high values (spikes)
	/// </summary>
	public class MedianFilter : OneToOneFilter
	{
		#region Properties
		
		/// <summary>
		/// Window should be odd; iHalf rounds down, so an even window is off centre.
		/// </summary>
		public int Window = 3;	//Window of +- 1 input sample

		#endregion

		#region Constructors
		
		public MedianFilter()
		{
		}

		public MedianFilter(int iWindow)
		{Window = iWindow;}

		#endregion

		#region Public Methods

		public override double[] Process(double[] dInput)
		{
			this.setSource(dInput);
			this.Process();
			return dmSrc;
		}
		
		//Median is a simple windowed order difference filter
		public override unsafe double Process()
		{
			double[] dmOut = new double[dmSrc.Length];	//New array to handle output data
			double[] dmTemp = new double[Window];		//Temp variable to hold values for each set of window values
			int i, j;

			// The first and last iHalf samples have no full window and are copied unchanged.
			int iHalf = (Window - 1) >> 1;

			fixed(double *pSrc = &dmSrc[0])
			{
				fixed(double *pOut = &dmOut[0])
				{
					double *pP = pSrc;
					double *pQ = pOut;

					//Column Zero
					for(i=0;i<iHalf;i++)
						*pQ++ = *pP++;
			
					//Last Column
					pP = pSrc + (dmSrc.Length - iHalf);
					pQ = pOut + (dmSrc.Length - iHalf);
					i = dmSrc.Length - iHalf;
					for(;i<dmSrc.Length;i++)
						*pQ++ = *pP++;

					//Middle
					pP = pSrc;
					pQ = pOut + iHalf;
					i = iHalf;

					for(;i<dmSrc.Length - iHalf;i++)	//...while i is less than the length of the src - iHalf...
					{
						// pP points to the window start, which is iHalf samples before the output
						// position pQ.
						double *pS = pP++;
						for(j=0;j<Window;j++)
							dmTemp[j] = *pS++;				//Load the window values into the temp array
			
						// Sorting a copy keeps the source intact for the windows that overlap.
						Basic.QuickSort(dmTemp);
						*pQ++ = dmTemp[iHalf];			//Output is set to medianed i position
					}
				}
			}
			dmSrc = new double[dmOut.Length];
			dmOut.CopyTo(dmSrc, 0);

			return 1.0;
		}
		#endregion
	}
}
