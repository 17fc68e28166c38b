#region using statements

using System;
using telbeLor;
#endregion
namespace prilaNex
{
    /// <summary>
    /// Base class for the FFT based filters found in this namespace.
    /// </summary>
    public class FFTFilter : Filter
    {
        #region Constants
        /// <summary>
        /// One full turn in radians, the angle step of FFT.
        /// </summary>
        private const double cAngle = 2.0 * Math.PI;
        #endregion
        #region Properties
        
        /// <summary>
        /// Only stored here; nothing in this class reads it.
        /// </summary>
        public bool Inverse = false;

        #endregion

        #region Constructors
        public FFTFilter():base()
		{
		}
		#endregion

        #region Protected Methods

        /// <summary>
        /// Forward transform of a real series, unscaled: X[k] = sum of x[n] * e^(-i 2 pi k n / N),
        /// one real and one imaginary value per input value.
        /// </summary>
        protected void FFT(double[] dInput, out double[] dReal, out double[] dImag)
        {
            int iN = dInput.Length;
            dReal = new double[iN];
            dImag = new double[iN];
            for (int k = 0; k < iN; k++)
            {
                for (int n = 0; n < iN; n++)
                {
                    double dArg = cAngle * ((long)k * n % iN) / iN;
                    dReal[k] += dInput[n] * Math.Cos(dArg);
                    dImag[k] -= dInput[n] * Math.Sin(dArg);
                }
            }
        }
        #endregion
    }
}
