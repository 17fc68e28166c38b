using System;
using prilaNex;
using Xunit;

public class FilterTests
{
	static void Near(double[] expected, double[] actual)
	{
		Assert.Equal(expected.Length, actual.Length);
		for (int i = 0; i < expected.Length; i++)
			Assert.Equal(expected[i], actual[i], 9);
	}

	[Fact]
	public void MedianRemovesASpikeAndKeepsTheEnds()
	{
		// Each window of three takes its median, so the 9 between two 1s becomes 1, while the end
		// values stay.
		Near(new double[] { 5, 1, 1, 1, 1, 1, 7 }, new MedianFilter(3).Process(new double[] { 5, 1, 1, 9, 1, 1, 7 }));
	}

	[Fact]
	public void AverageKeepsTheLengthAndSmooths()
	{
		// Each pair is averaged to 5, and 5 stretched back to 12 points stays 5.
		double[] result = new AverageFilter(2).Process(new double[] { 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10 });
		Near(new double[] { 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5 }, result);
		// A factor of 1.0 returns the input unchanged.
		Near(new double[] { 0, 0, 8, 0 }, new AverageFilter(1.0).Process(new double[] { 0, 0, 8, 0 }));
	}

	[Fact]
	public void DomainScaleStretchesAndShrinks()
	{
		DomainScaleFilter longer = new DomainScaleFilter(5);
		longer.setSource(new double[] { 0, 10, 20 });
		// Process returns 5/3 here, five output points over three input points.
		Assert.Equal(5 / 3.0, longer.Process(), 12);
		Near(new double[] { 0, 5, 10, 15, 20 }, longer.toDouble());
		// A shrink averages the points each output point covers, so the mean stays 11/3.
		Near(new double[] { 2, 6, 3 }, new DomainScaleFilter(3).Process(new double[] { 1, 3, 5, 7, 2, 4 }));
		Near(new double[] { 8 }, new DomainScaleFilter(1).Process(new double[] { 7, 9 }));
	}

	[Fact]
	public void GammaKeepsTheEndsOfItsRange()
	{
		// A quarter of 255 maps to half of 255, as 255 times the square root of 0.25 would.
		Near(new double[] { 0, 127.5, 255 }, new GammaFilter(2).Process(new double[] { 0, 63.75, 255 }));
	}

	[Fact]
	public void NoiseStaysWithinItsAmplitude()
	{
		double[] noisy = new NoiseFilter(1.0, 3).Process(new double[1000]);
		Assert.All(noisy, d => Assert.InRange(d, -1.0, 1.0));
		Assert.Contains(noisy, d => d != 0);
		Near(new double[] { 1, 2, 3 }, new NoiseFilter(5.0, 0.0).Process(new double[] { 1, 2, 3 }));
	}

	[Fact]
	public void QueueGivesTheSlidingMeans()
	{
		// Six values and a window of three give four means, from (1+2+3)/3 = 2 to (4+5+6)/3 = 5.
		Near(new double[] { 2, 3, 4, 5 }, new QueueFilter(3).Process(new double[] { 1, 2, 3, 4, 5, 6 }));
	}

	[Fact]
	public void HannWindowFadesToTheAverageAtTheEnds()
	{
		// The average is 1; the weights are 0, 0.5, 1, 0.5, 0.
		Near(new double[] { 1, 0.5, 5, 0.5, 1 }, new WindowFilter(eWindow.Hann).Process(new double[] { 0, 0, 5, 0, 0 }));
		Near(new double[] { 0, 0, 5, 0, 0 }, new WindowFilter(eWindow.Rectangle).Process(new double[] { 0, 0, 5, 0, 0 }));
	}

	[Fact]
	public void HistogramCountsIntoEqualBins()
	{
		HistogramFilter histogram = new HistogramFilter(4);
		histogram.setSource(new double[] { 8, 0, 1, 2, 3, 4, 5, 6, 7 });
		Assert.Equal(4 / 9.0, histogram.Process(), 12);
		// The maximum, 8, falls in the last bin.
		Near(new double[] { 2, 2, 2, 3 }, histogram.toDouble());
		// The bins start at the minimum 0 and are (8 - 0) / 4 = 2 wide, so 0 and 1 land in bin 0
		// and 6, 7 and 8 in bin 3.
		Assert.Equal(0.0, histogram.BinStart);
		Assert.Equal(2.0, histogram.BinInterval);

		// Three equal values all count in the first of the two bins.
		Near(new double[] { 3, 0 }, new HistogramFilter(2).Process(new double[] { 4, 4, 4 }));
	}

	[Fact]
	public void FFTMagPutsAToneInItsBinAndTheMeanInDC()
	{
		double[] series = new double[8];
		for (int n = 0; n < 8; n++)
			series[n] = 3 + 2 * Math.Cos(2 * Math.PI * 2 * n / 8);
		FFTMagFilter fft = new FFTMagFilter();
		fft.setSource(series);
		// Eight samples give five magnitudes, bins 0 to 4: the amplitude 2 shows in bin 2, bin 0
		// holds 0, and the mean 3 comes from DC.
		Assert.Equal(0.5, fft.Process());
		Near(new double[] { 0, 0, 2, 0, 0 }, fft.toDouble());
		Assert.Equal(3.0, fft.DC, 9);
	}

	[Fact]
	public void AChainOfFiltersThroughTheBaseClass()
	{
		Filter[] chain = { new MedianFilter(3), new DomainScaleFilter(3), new GammaFilter(1) };
		double[] data = { 0, 0, 90, 10, 20, 30, 40, 50, 60 };
		foreach (Filter f in chain)
			data = f.Process(data);
		// The median pass gives 0, 0, 10, 20, 20, 30, 40, 50, 60, shrinking to three averages each
		// run of three, and gamma 1 changes nothing.
		Near(new double[] { 10 / 3.0, 70 / 3.0, 50 }, data);
	}

	[Fact]
	public void SourceAndResultConversions()
	{
		Filter f = new Filter();
		f.setSource(new[] { 1, -2 });
		Near(new double[] { 1, -2 }, f.toDouble());
		f.setSource(new long[] { 5L });
		Near(new double[] { 5 }, f.toDouble());
		f.setSource(new[] { 2.9, -2.9 });
		// Conversion to integers truncates toward zero, so -2.9 gives -2.
		Assert.Equal(new[] { 2, -2 }, f.toInteger());
		Assert.Equal(new[] { 2L, -2L }, f.toLong());
		f.setSource(new[] { 1.5f });
		Assert.Equal(new[] { 1.5f }, f.toFloat());

		// The source is a copy; the result is the filter's own buffer.
		double[] input = { 1, 2 };
		double[] output = f.Process(input);
		input[0] = 9;
		Assert.Equal(1.0, f.toDouble()[0]);
		output[1] = 7;
		Assert.Equal(7.0, f.toDouble()[1]);
		Assert.Throws<IndexOutOfRangeException>(() => f.setSource(new int[0]));
	}

	[Fact]
	public void ASCMathAverageAndRange()
	{
		ASCMath math = new ASCMath();
		Assert.Equal(2.0, math.Average(new[] { 1, 2, 3 }));
		Assert.Equal(2.5, math.Average(new[] { 2.0, 3.0 }));
		Assert.Equal(4.0, math.Average(new long[] { 4 }));
		Assert.Equal(1.25, math.Average(new[] { 1f, 1.5f }));
		// The range of the integers is 7 - (-2) = 9.
		Assert.Equal(9.0, math.Range(new[] { 3, -2, 7 }));
		Assert.Equal(0.0, math.Range(new long[] { 5 }));
		double dMin = 0, dMax = 0;
		Assert.Equal(9.0, math.Range(new[] { 3.0, -2.0, 7.0 }, ref dMin, ref dMax));
		Assert.Equal(new[] { -2.0, 7.0 }, new[] { dMin, dMax });
		Assert.Equal(0.5, math.Range(new[] { 1f, 0.5f }, ref dMin, ref dMax));
		Assert.Equal(0.5, dMin);
		Assert.Throws<IndexOutOfRangeException>(() => math.Average(new double[0]));
	}
}
