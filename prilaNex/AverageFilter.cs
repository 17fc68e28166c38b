#region using statements

#endregion

namespace prilaNex
{
    /// <summary>
    /// Average filter concrete implementation.  Averages an array of data by a ratio equal to
    /// OutputLength/InputLength.  Can be used to smooth or speed up data.  Can be used as a
    /// LowPass filter when ratio is less than 1.
    /// </summary>
    public class AverageFilter : OneToOneFilter
    {
        #region Properties

        public double Ratio = 1.0;

        #endregion

        #region Constructors

        public AverageFilter()
        {
        }

        /// <summary>
        /// Initialize using dRatio, which must be greater than 0.0, as the ratio to
        /// average the data by
        /// </summary>
        public AverageFilter(double dRatio)
        { Ratio = dRatio; }

        #endregion

        #region Public Methods

        public override double[] Process(double[] dInput)
        {
            this.setSource(dInput);
            this.Process();
            return dmSrc;
        }

        /// <summary>
        /// Ratio defines the average ratio that the filter works on.  For a decimation value of 2, output
        /// size will be 1/2 of input.  If you use DoubleSpeed or HalfSpeed filters they will
        /// use this filter to accomplish their tasks
        /// </summary>
        public override double Process()
        {
            // A ratio of exactly 1.0 returns early and leaves the data untouched.
            if (Ratio == 1.0)
                return 1.0;

            DomainScaleFilter dsf = new DomainScaleFilter();		//Using DomainScale to accomplish this
            DomainScaleFilter dsf2 = new DomainScaleFilter(dmSrc.Length);
            // The integer cast truncates: 10 values at ratio 3.0 give a domain of 3, not 3.33.
            int iDomainValue = (int)(dmSrc.Length / Ratio);	//calculate the domain we need to end up with
            dsf.Domain = iDomainValue;
            // The first pass resizes to the reduced domain and the second stretches it back to the
            // original length, so the output keeps the input's size but loses detail.
            dmSrc = dsf.Process(dmSrc);	//Shrink or Expand the array to the necessary proportion using the DomainScale
            dmSrc = dsf2.Process(dmSrc);	//Restore it to the previous domain proportion
            return 1.0;
        }

        #endregion
    }
}
