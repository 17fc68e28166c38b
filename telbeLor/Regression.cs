/*
 * Abstract base for least-squares fits. Each setSource overload copies Y into dmY, builds matching
 * X values in dmX and clears Modeled; Model, implemented by subclasses, then fits against those
 * two arrays. Reset empties both arrays.
 */
#region using statements

using System;
#endregion

namespace telbeLor
{
	/// <summary>
	/// Base class for curve fitting using least squares method (Curve Fitting Toolkit).
	/// Currently implements an Polynomial regression class that allows users to fit to an
	/// arbitrary array of data with Nth order polynomial.
	/// </summary>
	public abstract class Regression
	{
		#region Properties
		
		protected double[] dmX;
		protected double[] dmY;
		public bool Modeled = false;

		#endregion

		#region Constructors

		public Regression()
		{
		}

		#endregion

		#region Public Virtual Methods

		public virtual void setSource(double[] Y)
		{
			Modeled = false;
			dmX = new double[Y.Length];
			dmY = new double[Y.Length];
			// Copying keeps later changes to the caller's array out of the fit. In this overload X
			// defaults to the indexes 0 to Length - 1.
			Y.CopyTo(dmY, 0);
			
			unsafe
			{
				fixed(double *pSrc = &dmX[0])
				{
					double *pX = pSrc;
					for(int i = 0; i < dmX.Length; i++)
						*pX++ = i;
				}
			}
		}

		public virtual void setSource(double[] Y, double Start)
		{
			Modeled = false;
			dmX = new double[Y.Length];
			dmY = new double[Y.Length];
			Y.CopyTo(dmY, 0);
			
			unsafe
			{
				fixed(double *pSrc = &dmX[0])
				{
					double *pX = pSrc;
					for(int i = 0; i < dmX.Length; i++)
						*pX++ = i + Start;
				}
			}
		}

		/// <summary>
		/// X runs from Start in steps of Interval, so a Y of length 3 with Start 10 and Interval
		/// 0.5 gives X values 10, 10.5 and 11.
		/// </summary>
		public virtual void setSource(double[] Y, double Start, double Interval)
		{
			Modeled = false;
			dmX = new double[Y.Length];
			dmY = new double[Y.Length];
			Y.CopyTo(dmY, 0);
			
			unsafe
			{
				fixed(double *pSrc = &dmX[0])
				{
					double *pX = pSrc;
					for(int i = 0; i < dmX.Length; i++)
						*pX++ = (i * Interval) + Start;
				}
			}
		}
		
		public virtual void setSource(double[] X, double[] Y)
		{
			// The lengths must match because each X is paired with the Y at the same index.
			if (X.Length != Y.Length)
				throw new ArgumentOutOfRangeException("Regression", "The X and Y arrays must have " +
					"the same length in order to calculate regression");
			Modeled = false;
			dmX = new double[X.Length];
			X.CopyTo(dmX, 0);
			dmY = new double[Y.Length];
			Y.CopyTo(dmY, 0);
		}

		public virtual void Reset()
		{
			dmX = new double[0];
			dmY = new double[0];
			Modeled = false;
		}

		#endregion

		#region Abstract

		public abstract Matrix Model();

		#endregion
	}
}
