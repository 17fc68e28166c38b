/*
 * Tests PolyRegression, whose Model returns the fitted coefficients as one column, and the
 * telbeLor LinkedList, which keeps pushed objects in order and supports enumeration, CopyTo and
 * Clear. The fits use setSource with y alone (x taken as the indices 0, 1, 2, ...), with y plus a
 * start and interval, or with separate x and y arrays.
 */
using System;
using System.Collections;
using telbeLor;
using Xunit;

public class PolyRegressionTests
{
	[Fact]
	public void FitsALineThroughSampleIndices()
	{
		PolyRegression fit = new PolyRegression(1);
		// At x = 0, 1, 2, 3 these values lie on y = 2x + 1.
		fit.setSource(new double[] { 1, 3, 5, 7 });
		Matrix model = fit.Model();
		// Highest power first: slope, then intercept.
		Assert.Equal(2.0, model[0, 0], 9);
		Assert.Equal(1.0, model[1, 0], 9);
	}

	[Fact]
	public void FitsAParabolaOnAStartAndInterval()
	{
		// y = x^2 - x + 2 at x = 1, 1.5, 2, 2.5, 3.
		double[] y = new double[5];
		for (int i = 0; i < 5; i++)
		{
			double x = 1 + 0.5 * i;
			y[i] = x * x - x + 2;
		}
		PolyRegression fit = new PolyRegression(2);
		fit.setSource(y, 1, 0.5);
		Matrix model = fit.Model();
		Assert.Equal(1.0, model[0, 0], 7);
		Assert.Equal(-1.0, model[1, 0], 7);
		Assert.Equal(2.0, model[2, 0], 7);

		// The points (0, 2), (1, 2) and (2, 4) lie on the same parabola, so its leading
		// coefficient is again 1.
		fit.setSource(new double[] { 0, 1, 2 }, new double[] { 2, 2, 4 });
		Assert.Equal(1.0, fit.Model()[0, 0], 7);
	}

	[Fact]
	public void RejectsMismatchedAndTooFewPoints()
	{
		PolyRegression fit = new PolyRegression(2);
		Assert.Throws<ArgumentOutOfRangeException>(() => fit.setSource(new double[] { 1, 2 }, new double[] { 1 }));
		// Two points cannot fix three coefficients: the normal matrix is singular.
		fit.setSource(new double[] { 1, 2 });
		Assert.Throws<ArgumentOutOfRangeException>(() => fit.Model());
	}
}

public class LinkedListTests
{
	[Fact]
	public void PushEnumerateCopyAndClear()
	{
		LinkedList list = new LinkedList();
		list.Push("a");
		list.Push(2);
		list.Push(3.5);

		ArrayList seen = new ArrayList();
		foreach (object o in list)
			seen.Add(o);
		// Enumeration yields items in the order they were pushed.
		Assert.Equal(new object[] { "a", 2, 3.5 }, seen.ToArray());

		object[] copy = new object[5];
		list.CopyTo(copy, 1);
		Assert.Equal(new object[] { null, "a", 2, 3.5, null }, copy);

		list.Clear();
		Assert.Equal(0, list.Count);
		Assert.False(list.GetEnumerator().MoveNext());
		list.Push("b");
		Assert.Equal(1, list.Count);
	}

	[Fact]
	public void EnumeratorResetStartsAgainFromTheHead()
	{
		LinkedList list = new LinkedList();
		list.Push(1);
		list.Push(2);
		IEnumerator e = list.GetEnumerator();
		Assert.True(e.MoveNext());
		Assert.True(e.MoveNext());
		Assert.False(e.MoveNext());
		e.Reset();
		Assert.True(e.MoveNext());
		// Reset goes back before the head, so the next MoveNext lands on the first item pushed.
		Assert.Equal(1, e.Current);
	}

	[Fact]
	public void CopyToErrors()
	{
		LinkedList list = new LinkedList();
		list.Push(1);
		list.Push(2);
		Assert.Throws<ArgumentOutOfRangeException>(() => list.CopyTo(new object[2], -1));
		Assert.Throws<ArgumentException>(() => list.CopyTo(new object[2, 2], 0));
		ArgumentException tooSmall = Assert.Throws<ArgumentException>(() => list.CopyTo(new object[2], 1));
		Assert.Equal("Array", tooSmall.ParamName);
		// An empty list still throws when the index equals the array length.
		ArgumentException pastEnd = Assert.Throws<ArgumentException>(() => new LinkedList().CopyTo(new object[2], 2));
		Assert.Equal("Index", pastEnd.ParamName);
	}
}
