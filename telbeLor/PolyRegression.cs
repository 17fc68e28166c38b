#region using statements

using System;
#endregion

namespace telbeLor
{
	/// <summary>
	/// Polynomial Regression utilizes the matrices to provide polynomial curve fitting.  The
	/// user can specify an order polynomial to be used to find the best fit.  This class makes
	/// very heavy use of the matrix class provided with MathEngine.  Matrix math is used to
	/// create an inverse matrix.
	/// </summary>
	public class PolyRegression : Regression
	{
		public int Order = 1;

		protected unsafe double Summation(int iX, double[] oX, int iY, double[] oY)
		{
			int i;
			double dA=0;
			if (oX.Length != oY.Length)			//Arrays must be the same size
				throw new ArgumentOutOfRangeException("Array sizes must match for summation");

			fixed(double *pX = &oX[0])
			{
				fixed(double *pY = &oY[0])
				{
					double *pSrc1 = pX;
					double *pSrc2 = pY;
					for(i=0;i<oX.Length;i++)
						dA += Math.Pow(*pSrc1++,iX) * Math.Pow(*pSrc2++,iY);
				}
			}
			return dA;
		}

		protected double Summation(int iX, double[] oX)
		{
			// The all-zero Y is raised only to the power 0, so each term becomes x^iX.
			double[] oY = new double[oX.Length];
			return Summation(iX, oX, 0, oY);
		}

		public PolyRegression(int iOrder)
		{
			Order=iOrder;
		}

		public override Matrix Model()
		{
			int i,j;
			int iMatSize = Order+1;
			int exp;
			Matrix A = new Matrix(iMatSize,iMatSize);//two dim dependent
			Matrix B = new Matrix(iMatSize,1);		//one dim independent
		
			for(i=0;i<iMatSize;i++)
			{
				for(j=0;j<iMatSize;j++)
				{
					// Normal equations are laid out highest power first: for Order 1, A = [[Σx²,
					// Σx], [Σx, n]].
					exp = Order * 2 - (i+j);
					A[i,j] = Summation(exp, dmX);
				}
			}

			for(i=0;i<iMatSize;i++)
			{
				exp = Order - i;
				// The coefficient vector comes out highest power first: for Order 1 it is [slope,
				// intercept].
				B[i,0] = Summation(exp, dmX, 1, dmY);
			}

			// Inverting by cofactors is factorial in cost and is singular when there are fewer
			// distinct X values than Order+1.
			return A.Inverse() * B;		//Calc finall answer
		}
	}
}
