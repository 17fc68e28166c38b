/*
 * Computes the mean and the spread (largest minus smallest value) of numeric arrays, with one
 * overload per element type. Each method pins the array with fixed and walks it with a pointer,
 * widening every element to double before it is summed or compared. The methods share no state.
 */
using System;
namespace prilaNex
{
	public class ASCMath
	{
		public const double п = 3.14159265358979;
		public const double e = 2.71828183;
		/// <summary>
		/// Sums into a double, so int or long totals cannot wrap; for example {1, 2, 4} gives 7 / 3
		/// ≈ 2.333. An empty array throws at &amp;oA[0] before any division happens.
		/// </summary>
		public unsafe double Average(double[] oA)
		{
			int i;
			double dResult = 0;
			double* p;
			fixed(double* q = &oA[0])
			{
				p = q;
				for(i = 0; i < oA.Length; i++) dResult += *p++;
			}
			return dResult/oA.Length;
		}
		public unsafe double Average(int[] oA)
		{
			int i;
			double dResult = 0;
			int* p;
			fixed(int* q = &oA[0])
			{
				p = q;
				for(i = 0; i < oA.Length; i++) dResult += *p++;
			}
			return dResult/oA.Length;
		}
		/// <summary>
		/// Long values beyond 2^53 lose their low digits when widened to double for the sum.
		/// </summary>
		public unsafe double Average(long[] oA)
		{
			int i;
			double dResult = 0;
			long* p;
			fixed(long* q = &oA[0])
			{
				p = q;
				for(i = 0; i < oA.Length; i++) dResult += *p++;
			}
			return dResult/oA.Length;
		}
		public unsafe double Average(float[] oA)
		{
			int i;
			double dResult = 0;
			float* p;
			fixed(float* q = &oA[0])
			{
				p = q;
				for(i = 0; i < oA.Length; i++) dResult += *p++;
			}
			return dResult/oA.Length;
		}
		/// <summary>
		/// Seeds min and max from the first element, then one pass keeps the smallest and largest
		/// values; {3, -1, 5} gives 5 - (-1) = 6, and a one-element array gives 0.
		/// </summary>
		public unsafe double Range(double[] oA)
		{
			double* p;
			double dMin, dMax;
			int i;
			fixed(double* q = &oA[0])
			{
				p = q;
				dMin = *p;
				dMax = *p;
				for(i = 0; i < oA.Length; i++)
				{
					if(*p < dMin) dMin = *p;
					if(*p > dMax) dMax = *p;
					p++;
				}
			}
			return Math.Abs(dMax - dMin);
		}
		public unsafe double Range(float[] oA)
		{
			float* p;
			double dMin, dMax;
			int i;
			fixed(float* q = &oA[0])
			{
				p = q;
				dMin = *p;
				dMax = *p;
				for(i = 0; i < oA.Length; i++)
				{
					if(*p < dMin) dMin = *p;
					if(*p > dMax) dMax = *p;
					p++;
				}
			}
			return Math.Abs(dMax - dMin);
		}
		public unsafe double Range(int[] oA)
		{
			int* p;
			double dMin, dMax;
			int i;
			fixed(int* q = &oA[0])
			{
				p = q;
				dMin = *p;
				dMax = *p;
				for(i = 0; i < oA.Length; i++)
				{
					if(*p < dMin) dMin = *p;
					if(*p > dMax) dMax = *p;
					p++;
				}
			}
			return Math.Abs(dMax - dMin);
		}
		public unsafe double Range(long[] oA)
		{
			long* p;
			double dMin, dMax;
			int i;
			fixed(long* q = &oA[0])
			{
				p = q;
				dMin = *p;
				dMax = *p;
				for(i = 0; i < oA.Length; i++)
				{
					if(*p < dMin) dMin = *p;
					if(*p > dMax) dMax = *p;
					p++;
				}
			}
			return Math.Abs(dMax - dMin);
		}
		/// <summary>
		/// Same scan, but the caller's dMin and dMax are overwritten with the first element before
		/// the loop, so their incoming values never take part; they come back holding the extremes.
		/// </summary>
		public unsafe double Range(double[] oA, ref double dMin, ref double dMax)
		{
			double* p;
			int i;
			fixed(double* q = &oA[0])
			{
				p = q;
				dMin = *p;
				dMax = *p;
				for(i = 0; i < oA.Length; i++)
				{
					if(*p < dMin) dMin = *p;
					if(*p > dMax) dMax = *p;
					p++;
				}
			}
			return Math.Abs(dMax - dMin);
		}
		public unsafe double Range(float[] oA, ref double dMin, ref double dMax)
		{
			float* p;
			int i;
			fixed(float* q = &oA[0])
			{
				p = q;
				dMin = *p;
				dMax = *p;
				for(i = 0; i < oA.Length; i++)
				{
					if(*p < dMin) dMin = *p;
					if(*p > dMax) dMax = *p;
					p++;
				}
			}
			return Math.Abs(dMax - dMin);
		}
		public unsafe double Range(int[] oA, ref double dMin, ref double dMax)
		{
			int* p;
			int i;
			fixed(int* q = &oA[0])
			{
				p = q;
				dMin = *p;
				dMax = *p;
				for(i = 0; i < oA.Length; i++)
				{
					if(*p < dMin) dMin = *p;
					if(*p > dMax) dMax = *p;
					p++;
				}
			}
			return Math.Abs(dMax - dMin);
		}
		/// <summary>
		/// Elements are compared after widening to double, so long values that differ only beyond
		/// 2^53 can compare equal.
		/// </summary>
		public unsafe double Range(long[] oA, ref double dMin, ref double dMax)
		{
			long* p;
			int i;
			fixed(long* q = &oA[0])
			{
				p = q;
				dMin = *p;
				dMax = *p;
				for(i = 0; i < oA.Length; i++)
				{
					if(*p < dMin) dMin = *p;
					if(*p > dMax) dMax = *p;
					p++;
				}
			}
			return Math.Abs(dMax - dMin);
		}
	}
}
