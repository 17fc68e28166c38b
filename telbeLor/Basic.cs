#region using statements

using System;
using telbeLor;
#endregion

namespace telbeLor
{
	//This class holds some of the most basic statistical and math functions,
	//mostly of a univariate type which are otherwise used frequently in MathEngine

	/// <summary>
	/// Methods exposing various very basic mathematical functions
	/// </summary>
	public partial class Basic
	{

		#region Methods

		#region Statistical

		/// <summary>
		/// Return the average (mean) of an array of data
		/// </summary>
		/// <param name="oA"></param>
		/// <returns></returns>
		public static unsafe double Average(double[] oA)
		{
			int i;
			double dSum = 0.0;
			
			// Taking the address of element zero throws on an empty array, so every method here
			// needs at least one value.
			fixed(double *pA = &oA[0])
			{
				double *p = pA;
				for (i = 0; i < oA.Length; i++)
					dSum += *p++;
			}
			// The sum is divided by the array length, so every element carries the same weight.
			return dSum / oA.Length;
		}

		/// <summary>
		/// Return the standard deviation of an array of data
		/// </summary>
		/// <param name="oA"></param>
		/// <returns></returns>
		public static unsafe double StandardDeviation(double[] oA)
		{ 
			int i;
			double dTemp = 0.0;
			double dSum = 0.0;

			dTemp = Basic.Average(oA);
			
			fixed(double *pA = &oA[0])
			{
				double *p = pA;
				for (i = 0; i < oA.Length; i++)
					dSum += Math.Pow(((*p++) - dTemp), 2.0);
			}
			// The divisor is Length - 1 (sample deviation), so a single value gives 0/0, which is
			// NaN.
			return Math.Sqrt(dSum / (oA.Length - 1));
		}

		/// <summary>
		/// Returns the sum of an array of data
		/// </summary>
		/// <param name="oA"></param>
		/// <returns></returns>
		public static unsafe double Sum(double[] oA)
		{
			int i;
			double dSum = 0.0;
			
			fixed(double *pA = &oA[0])
			{
				double *p = pA;
				for (i = 0; i < oA.Length; i++)
					dSum += *p++;
			}

			return dSum;
		}
        #endregion

        #region Univariate

        //Finds the range of an array of values.  If more than one index holds the max or min value,
		//only the first value is returned
		/// <summary>
		/// Return the range of values in an array
		/// </summary>
		/// <param name="oA"></param>
		/// <returns></returns>
		public static unsafe double Range(double[] oA)
		{
			double *pA;
			double dMin, dMax;
			int i;

			fixed(double *pSrc = &oA[0])
			{
				pA = pSrc;
				// Both bounds start at the first element, so the loop can compare against real
				// data from its first pass.
				dMin = *pA;
				dMax = *pA;
				for(i=0;i<oA.Length;i++)
				{
					if (*pA < dMin)
						dMin = *pA;
					if (*pA > dMax)
						dMax = *pA;
					pA++;
				}
			}
			// For example {3, -2, 5} gives min -2, max 5 and a range of 7.
			return Math.Abs(dMax - dMin);
		}

		/// <summary>
		/// Get the range of an array as well as set the values for dMin and dMax to the
		/// appropriate minimum and maximum array values
		/// </summary>
		/// <param name="oA"></param>
		/// <param name="dMin"></param>
		/// <param name="dMax"></param>
		/// <returns></returns>
		public static unsafe double Range(double[] oA, ref double dMin, ref double dMax)
		{
			double *pA;
			int i;

			fixed(double *pSrc = &oA[0])
			{
				pA = pSrc;
				// The ref outputs are overwritten; their incoming values are ignored.
				dMin = *pA;
				dMax = *pA;
				for(i = 0; i < oA.Length; i++)
				{
					if (*pA < dMin)
						dMin = *pA;
					if (*pA > dMax)
						dMax = *pA;
					pA++;
				}
			}
			return Math.Abs(dMax - dMin);
		}

		//
		// QuickSort to sort a 1-D array must be insanely fast even with recursive calls as seen
		//  in the original.  It is now recursion free though.
		//
		// Scientific American, December 1992, Quick Sort Recursive Code 10. In Mac Pascal.
		/// <summary>
		/// QuickSort algorithm, standard non-recursive implementation.
		/// </summary>
		/// <param name="oAt">Array to be sorted.</param>
		public static void QuickSort(double[] oAt)
		{
			int i, j, p, iLow, iHigh;
			double h;

			// The fixed stack depth of 32 holds because the larger part is always pushed and the
			// smaller part is sorted next, so depth stays about log2(n).
			int[] iStack_lower = new int[32];
			int[] iStack_upper = new int[32];
			int iStackPtr = 0;

			// Initialize variables for non-recursive QuickSort
			iStack_lower[0] = 0;
			// An empty array gives an upper bound of -1, so the loop below does nothing.
			iStack_upper[0] = oAt.GetUpperBound(0);

			// Loop through and split the array recursively without
			// recursive function calls
			for (; iStackPtr >= 0; iStackPtr--)
			{
				i = iStack_lower[iStackPtr];
				j = iStack_upper[iStackPtr];

				while (i < j)
				{
					// PARTITION or "split" the arrays
					p = i + ((j - i) >> 1);         // Get centroid of array - instead of (i+j)/2, which breaks on large #'s
					// Swap "centroid" of array with lower element, which serves as the pivot
					h = oAt[i];
					oAt[i] = oAt[p];
					oAt[p] = h;

					iLow = i + 1;
					iHigh = j;

					// Continue loop until arrays split
					for (; ; )
					{
						// Find out of order element from bottom of array
						for (; iLow < iHigh; iLow++)
						{
							if (oAt[i] <= oAt[iLow]) break;
						}

						// Find out of order element from top of array
						for (; iHigh >= iLow; iHigh--)
						{
							if (oAt[iHigh] <= oAt[i]) break;
						}

						// Check to see if partition is complete
						if (iLow >= iHigh)
						{
							break;
						}
						else
						{
							// Swap low array [iLow] with higher array [iHigh]
							h = oAt[iLow];
							oAt[iLow] = oAt[iHigh];
							oAt[iHigh] = h;
							iHigh = iHigh - 1; // Set iHigh away from swap to correspond correctly to iLow
							iLow = iLow + 1;  // Set iLow away from swap to correspond correctly to iHigh
						} //End If
					} // Next

					// Finish partitioning(swapping) the pivot into place
					h = oAt[i];
					// After the scan, iHigh marks the last element not greater than the pivot, so
					// swapping puts the pivot at its final sorted position.
					oAt[i] = oAt[iHigh];
					oAt[iHigh] = h;

					// Decide which partition to do first, the smaller or larger half
					p = iHigh;
					// The larger side is pushed for later and the loop goes on with the smaller
					// side, which keeps the stack shallow.
					if ((p - i) <= (j - p))
					{
						if (p + 1 < j)
						{
							iStack_lower[iStackPtr] = p + 1;
							iStack_upper[iStackPtr] = j;
							iStackPtr += 1;
						} // End If
						j = p - 1;
					}
					else
					{
						if (p - 1 > i)
						{
							iStack_lower[iStackPtr] = i;
							iStack_upper[iStackPtr] = p - 1;
							iStackPtr += 1;
						} // End If
						i = p + 1;
					} // End If
				} // Wend
			} // 10
		}
		#endregion
        #endregion
    }
}
