/*
 * Computes a moving average in which each output value is the mean of Window consecutive inputs.
 * The output has Window - 1 fewer values than the input and replaces dmSrc.
 */
#region using statements

using System;
#endregion

namespace prilaNex
{
	/// <summary>
	/// Queue filter is used to create output uniformally averaged by a Window
	/// </summary>
	public class QueueFilter : Filter
	{
		#region Properties
		
		public int Window = 2;	// Window of +- 1 input sample

		#endregion

		#region Constructors
		
		public QueueFilter()
		{
		}

		public QueueFilter(int iWindow)
		{Window = iWindow;}

		#endregion

		#region Public Methods

		public override double[] Process(double[] dInput)
		{
			this.setSource(dInput);
			this.Process();
			return dmSrc;
		}

		public override unsafe double Process()
		{
			// With 5 inputs and Window 2 the output holds 4 values; the new array starts at zero,
			// which the summing loop relies on.
			double[] dmOut = new double[dmSrc.Length - Window + 1];
			int i, j;

			fixed(double *pSrc = &dmSrc[0])
			{
				fixed(double *pOut = &dmOut[0])
				{
					double *pS = pSrc;
					double *pO = pOut;
					double *pT;

					for(i=0;i<=dmSrc.Length - Window;i++)
					{
						// pT starts at the current window while pS moves on by one, so windows
						// overlap: inputs 1, 3, 5 with Window 2 give 2, 4.
						pT = pS++;
						for(j=0;j<Window;j++)
							*pO = *pO + *pT++;
						*pO++ /= Window;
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
