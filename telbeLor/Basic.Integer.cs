/*
 * Provides integer-array helpers: a median filter over a 2D grid, a mean and sample standard
 * deviation computed by walking pinned pointers, and an in-place iterative quicksort that the
 * median filter calls on every window it gathers.
 */
using System;

namespace telbeLor
{
	public partial class Basic
	{
		public static int[,] MedianFilter(int[,] iSrc, int iWindow)
		{
			// For iWindow 3 this is 1, so each edge loses one cell and a 10x10 input gives an 8x8
			// result.
			int iWindowHalf = (iWindow - 1) >> 1;

			int[,] iRet = new int[iSrc.GetLength(0) - iWindowHalf * 2, iSrc.GetLength(1) - iWindowHalf * 2];
			int[] iK = new int[iWindow*iWindow];

			for(int i = iWindowHalf; i < iSrc.GetLength(0) - iWindowHalf; i++)
			{
				for(int j = iWindowHalf; j < iSrc.GetLength(1) - iWindowHalf; j++)
				{				
					for(int ii = 0; ii < iWindow*iWindow; ii++)
						iK[ii] = iSrc[i+((ii)/iWindow - iWindowHalf) , j+((ii)%iWindow - iWindowHalf) ]; 

					Basic.QuickSort(iK);
					// Middle of the sorted window; 9 values give index 4.
					iRet[i - iWindowHalf, j - iWindowHalf] = iK[((iWindow*iWindow)-1)>>1];
				}
			}

			return iRet;
		}

		public unsafe static double Average(int[] oA)
		{
			int i;
			double dRet = 0.0f;

			fixed(int* pA = &oA[0])
			{
				int* current = pA;
				for(i = 0; i < oA.Length; i++)
				{
						dRet += *current;
						current++;
				}
			}
			return dRet / oA.Length;
		}

		public unsafe static double StandardDeviation(int[] oA)
		{
			int i;
			double dRet = 0.0;
			double dSum2 = 0.0;

			dRet = Average(oA);
			fixed(int* pA = &oA[0])
			{
				int* current = pA;
				for(i = 0; i < oA.Length; i++)
				{
						dSum2 += Math.Pow( *current - dRet, 2);
						current++;
				}				 
			}
		
			// Divides by n-1, the sample form.
			return Math.Sqrt(dSum2/(oA.Length - 1));
		}

		public static void QuickSort(int[] oAt)
		{
			int[] stackL=new int[32]; //stacksize
			int[] stackR=new int[32];
			int max=0;
			stackL[0]=0;
			stackR[0]=oAt.GetUpperBound(0);

			while(max>=0)
			{
				int L,R,v,i,j;
				L=stackL[max];
				R=stackR[max];
				while(L<R)
				{
					i=L+((R-L) >> 1);
					v=oAt[L]; oAt[L]=oAt[i]; oAt[i]=v;
					i=L+1; j=R;
					while(true)
					{
						while(i < j)if(oAt[L] <= oAt[i])break;
							else i++;
						while(j >= i)if(oAt[j] <= oAt[L])break;
							else j--;
						if(i >= j)break;
						v=oAt[i]; oAt[i]=oAt[j]; oAt[j]=v;
						j--;
						i++;
					}
					//SWAP
					v=oAt[L]; oAt[L]=oAt[j]; oAt[j]=v;
					i=j;
					// Pushes the larger side and keeps looping on the smaller, which keeps the
					// stack depth logarithmic.
					if(i-L <= R-i)
					{
						if(i+1 < R)
						{stackL[max]=i+1; stackR[max]=R; max++;}
						R=i-1;
					}
					else
					{
						if(i-1>L)
						{stackL[max]=L; stackR[max]=i-1; max++;}
						L=i+1;
					}
				} //while L<R
				max--;
			} //while max
		}
	}
}
