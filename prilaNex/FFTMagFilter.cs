#region using statements

using System;
using telbeLor;
#endregion
namespace prilaNex
{
    /// <summary>
    /// Holds methods used to calculate FFT magnitude
    /// </summary>
    public class FFTMagFilter : FFTFilter
    {
        #region Properties

        public double DC = 0.0;

        #endregion

        #region Constructors

        public FFTMagFilter()
        {
        }

        #endregion

        #region Public Methods
	
        public override double[] Process(double[] dInput)
        {
            this.setSource(dInput);
            this.Process();
            return dmSrc;
        }

        public override double Process()
        {
            double[] dmSrc_r, dmSrc_i;

            // FFT, inherited from FFTFilter, splits the spectrum into real and imaginary arrays.
            FFT(dmSrc, out dmSrc_r, out dmSrc_i);

            dmSrc = FFTMag(dmSrc_r, dmSrc_i);

            // Returns the output-to-input length ratio, since the magnitude covers only half the
            // spectrum.
            return 0.5;	//The total length of the FFT mag will be half of src
        }

        #endregion

        #region Protected Methods

        /// <summary>
        /// Calculates the FFT Magnitude from separate FFT real and imaginary arrays.
        /// </summary>
        protected unsafe double[] FFTMag(double[] dReal, double[] dImag)
        {
            double[] dOut;
            double* pReal, pReal2, pImag, pImag2, pOut;
            int i;
            int iL = dReal.Length;

            // For 8 inputs the output has 8/2+1 = 5 bins, from DC up to the Nyquist bin.
            dOut = new double[(iL / 2) + 1];	//Only need 1/2 of FFT magnitude

            fixed (double* p = &dReal[0], p2 = &dImag[0], pO = &dOut[0])
            {
                // The DC term is kept apart in this property, and output bin 0 is forced to 0.
                DC = *p / dReal.Length;

                pOut = pO;
                pReal = p + 1;
                pImag = p2 + 1;
                // The second pointer walks down from the top so that each bin k is paired with its
                // mirror bin L-k.
                pReal2 = p + dReal.Length - 1;
                pImag2 = p2 + dImag.Length - 1;
                
                *pOut++ = 0.0;	//Set the first value, because the for loop will
                //skip it

                for (i = 1; i <= iL / 2; i++)				//Load the complex vector
                    *pOut++ = Math.Sqrt(Math.Pow(*pReal++ + *pReal2--, 2.0) +
                        Math.Pow(*pImag++ - *pImag2--, 2.0)) / iL;//Calculate the mag, "scale" by 1/2 because the mag is
                //doubled to account for the reflected half.
            }
            return dOut;
        }
        #endregion
    }
}
