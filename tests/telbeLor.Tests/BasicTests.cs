/*
 * Tests the static helpers of telbeLor.Basic: the 2-D integer median filter, average, sample
 * standard deviation, sum, range and both QuickSort forms, including the empty and single-value
 * cases.
 */
using System;
using telbeLor;
using Xunit;

public class BasicTests
{
	[Fact]
	public void MedianFilterRemovesASpikeAndLosesTheBorder()
	{
		int[,] src = new int[5, 6];
		for (int i = 0; i < 5; i++)
			for (int j = 0; j < 6; j++)
				src[i, j] = 10 + j;
		src[2, 3] = 200;

		int[,] result = Basic.MedianFilter(src, 3);

		Assert.Equal(3, result.GetLength(0));
		Assert.Equal(4, result.GetLength(1));
		// The output cell (1, 2) is the window round the spike at (2, 3): its median is 13.
		Assert.Equal(13, result[1, 2]);
		// The corner output's window covers columns 0 to 2, three each of 10, 11 and 12, whose
		// median is 11.
		Assert.Equal(11, result[0, 0]);
	}

	[Fact]
	public void StatisticsOfIntegersAndDoubles()
	{
		Assert.Equal(4.0, Basic.Average(new[] { 2, 4, 6 }));
		// The mean is 4, the squared deviations sum to 4 + 0 + 4 = 8, and 8 / (3 - 1) = 4 has
		// square root 2.
		Assert.Equal(2.0, Basic.StandardDeviation(new[] { 2, 4, 6 }));
		Assert.Equal(2.0, Basic.Average(new[] { 1.5, 2.5 }));
		// Mean 2, squared deviations 0.25 + 0.25 = 0.5, divided by 2 - 1, gives the square root of
		// 0.5.
		Assert.Equal(Math.Sqrt(0.5), Basic.StandardDeviation(new[] { 1.5, 2.5 }), 12);
		Assert.Equal(6.0, Basic.Sum(new[] { 1.5, 2.5, 2.0 }));
		Assert.Equal(7.0, Basic.Range(new[] { 3.0, -2.0, 5.0 }));

		// The starting bounds lie outside the data, so the results show they are replaced rather
		// than compared against.
		double dMin = 99, dMax = -99;
		Assert.Equal(7.0, Basic.Range(new[] { 3.0, -2.0, 5.0 }, ref dMin, ref dMax));
		Assert.Equal(-2.0, dMin);
		Assert.Equal(5.0, dMax);
	}

	[Fact]
	public void StandardDeviationIsTheSampleFormSoOneValueIsNaN()
	{
		Assert.True(double.IsNaN(Basic.StandardDeviation(new[] { 5 })));
		Assert.True(double.IsNaN(Basic.StandardDeviation(new[] { 5.0 })));
	}

	[Fact]
	public void EmptyArraysThrow()
	{
		Assert.Throws<IndexOutOfRangeException>(() => Basic.Average(new int[0]));
		Assert.Throws<IndexOutOfRangeException>(() => Basic.Average(new double[0]));
		Assert.Throws<IndexOutOfRangeException>(() => Basic.Sum(new double[0]));
		Assert.Throws<IndexOutOfRangeException>(() => Basic.Range(new double[0]));
	}

	[Fact]
	public void QuickSortSortsBothFormsWithDuplicates()
	{
		int[] ints = { 5, -1, 3, 3, 0, 9, -7, 3 };
		Basic.QuickSort(ints);
		Assert.Equal(new[] { -7, -1, 0, 3, 3, 3, 5, 9 }, ints);

		double[] doubles = { 2.5, -0.5, 2.5, 10, 1 };
		Basic.QuickSort(doubles);
		Assert.Equal(new[] { -0.5, 1, 2.5, 2.5, 10 }, doubles);

		// Empty arrays sort without throwing.
		Basic.QuickSort(new int[0]);
		Basic.QuickSort(new double[0]);
	}

	[Fact]
	public void QuickSortHandlesLongOrderedAndReversedInput()
	{
		// Sorted and reversed runs are the cases a fixed 32-entry stack must survive.
		int[] ascending = new int[100000];
		double[] descending = new double[100000];
		for (int i = 0; i < ascending.Length; i++)
		{
			ascending[i] = i;
			descending[i] = -i;
		}
		Basic.QuickSort(ascending);
		Basic.QuickSort(descending);
		for (int i = 1; i < ascending.Length; i++)
		{
			Assert.True(ascending[i - 1] <= ascending[i]);
			Assert.True(descending[i - 1] <= descending[i]);
		}
	}
}
