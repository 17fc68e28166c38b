#region using statements

using System;
#endregion

namespace prilaNex
{
	/// <summary>
	/// Filter that adds a pseudo-random noise to an array of data values.  Noise
	/// values are centered about zero with a specified amplitude used to define the maximum amplitude
	/// of the noise values.  All noise values created will have no values higher than the amplitude.
	/// Users have the freedom to adjust both the magnitude and the frequency of the noise added as
	/// well as the ability to simulate recusive averaging by the use of the recursion value.
	/// </summary>
	public class NoiseFilter : OneToOneFilter
	{
		#region Properties

		public double Amplitude = 0.0;
		public double Frequency = 1.0;
		public int Recursion = 1;

		#endregion

		#region Constructors

		public NoiseFilter()
		{
		}

		public NoiseFilter(double dAmplitude)
		{ Amplitude = dAmplitude; }

		public NoiseFilter(double dAmplitude, int iRecursion)
		{Amplitude = dAmplitude; Recursion = iRecursion;}

		public NoiseFilter(double dAmplitude, double dFrequency)
		{Amplitude = dAmplitude; Frequency = dFrequency;}

		public NoiseFilter(double dAmplitude, int iRecursion, double dFrequency)
		{Amplitude = dAmplitude; Recursion = iRecursion; Frequency = dFrequency;}
		#endregion

		#region Public Methods

		public override double[] Process(double[] dInput)
		{
			this.setSource(dInput);
			this.Process();
			return dmSrc;
		}

		public override unsafe double Process()
		{
			int i, j;
			double *pSrc;
			// The amplitude is split across the passes, so the summed noise stays within
			// ±Amplitude.
			double dTempAmp = Amplitude / Recursion;
			// A time-seeded generator made on every call can repeat its sequence when calls come
			// close together.
			Random ran = new Random();
		
			fixed(double *pA = &dmSrc[0])
			{
				pSrc = pA;
				for(i=0;i<dmSrc.Length;i++)
				{
					// Frequency is the chance each sample receives noise; 1.0 or more affects
					// every sample.
					if(ran.NextDouble() < Frequency)
					{
						for (j = 0; j < Recursion; j++)
							*pSrc = *pSrc + (ran.NextDouble() - 0.5) * dTempAmp * 2;
					}
					pSrc++;
				}
			}
		
			return 1.0;
		}
		#endregion
	}
}
