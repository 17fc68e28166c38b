#region using statements

using System;
using telbeLor;
using jalvaVia;
#endregion
namespace prilaNex
{
    /// <summary>
    /// Base class for the FFT based filters found in this namespace.
    /// </summary>
    public class FFTFilter : Filter
    {
        #region DLL Definitions
        /// <summary>
        /// Declared but never read in this class.
        /// </summary>
        private const double cAngle = 6.2831853071795862000; //= 2.0*Math.PI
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
    }
}
