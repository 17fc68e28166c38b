/*
 * Holds a numeric series as a double array and converts it to and from int, long and float arrays.
 * setSource always allocates a fresh array, so later changes to the caller's array do not reach
 * it. Process(double[]) loads a series, runs the virtual Process() that subclasses override to
 * rewrite dmSrc, and returns dmSrc itself. The base Process() leaves the data unchanged and
 * returns 1.
 */
using System;
namespace prilaNex
{
	public class Filter
	{
		
		// Field for source
		protected double[] dmSrc;

		// Constructors
		public Filter()
		{
		}
		/// <summary>
		/// Pins both arrays and copies element by element, widening each value to double; an empty
		/// array throws at &amp;Value[0], while the double overload copies an empty array without
		/// error.
		/// </summary>
		public unsafe void setSource(int[] Value)
		{
			dmSrc = new double[Value.Length];
			int i;
			fixed(int* p = &Value[0])
				fixed(double* q = &dmSrc[0])
				{
					int* d = p;
					double* h = q;
					for(i = 0; i < dmSrc.Length; i++)
						*h++ = *d++;
				}
		}
		public unsafe void setSource(long[] Value)
		{
			dmSrc = new double[Value.Length];
			int i;
			fixed(long* p = &Value[0])
				fixed(double* q = &dmSrc[0])
				{
					long* d = p;
					double* h = q;
					for(i = 0; i < dmSrc.Length; i++)
						*h++ = *d++;
				}
		}
		public unsafe void setSource(float[] Value)
		{
			dmSrc = new double[Value.Length];
			int i;
			fixed(float* p = &Value[0])
				fixed(double* q = &dmSrc[0])
				{
					float* d = p;
					double* h = q;
					for(i = 0; i < dmSrc.Length; i++)
						*h++ = *d++;
				}
		}
		public void setSource(double[] Value)
		{
			dmSrc = new double[Value.Length];
			Value.CopyTo(dmSrc, 0);
		}
		/// <summary>
		/// Returns the internal array, not a copy, so writes to it change the filter's data.
		/// </summary>
		public double[] toDouble()
		{
			return dmSrc;
		}
		/// <summary>
		/// The cast truncates toward zero: 2.7 becomes 2 and -2.7 becomes -2. Calling this before
		/// any setSource fails on the null dmSrc.
		/// </summary>
		public unsafe int[] toInteger()
		{
			int[] oResult = new int[dmSrc.Length];
			int i;
			fixed(double* p = &dmSrc[0])
				fixed(int* q = &oResult[0])
				{
					double* d = p;
					int* h = q;
					for(i = 0; i < dmSrc.Length; i++)
						*h++ = (int) (*d++);
				}
			return oResult;
		}
		public unsafe long[] toLong()
		{
			long[] oResult = new long[dmSrc.Length];
			int i;
			fixed(double* p = &dmSrc[0])
				fixed(long* q = &oResult[0])
				{
					double* d = p;
					long* h = q;
					for(i = 0; i < dmSrc.Length; i++)
						*h++ = (long) (*d++);
				}
			return oResult;
		}
		public unsafe float[] toFloat()
		{
			float[] oResult = new float[dmSrc.Length];
			int i;
			fixed(double* p = &dmSrc[0])
				fixed(float* q = &oResult[0])
				{
					double* d = p;
					float* h = q;
					for(i = 0; i < dmSrc.Length; i++)
						*h++ = (float) (*d++);
				}
			return oResult;
		}
		public virtual double[] Process(double[] dInput)
		{
			setSource(dInput);
			Process();
			return dmSrc;
		}
		public virtual double Process()
		{
			return 1;
		}
	}
}
