/*
 * Tests telbeLor.Matrix, built either from rows through M or as rows by columns filled with one
 * value; results are compared with ==, which the last test shows compares the shape and every
 * value.
 */
using System;
using telbeLor;
using Xunit;

public class MatrixTests
{
	static Matrix M(params double[][] rows)
	{
		return new Matrix(rows);
	}

	[Fact]
	public void AlgebraOnSmallMatrices()
	{
		Matrix a = M(new double[] { 1, 2 }, new double[] { 3, 4 });
		Matrix b = M(new double[] { 5, 6 }, new double[] { 7, 8 });

		Assert.True(a + b == M(new double[] { 6, 8 }, new double[] { 10, 12 }));
		Assert.True(b - a == new Matrix(2, 2, 4));
		Assert.True(a * 2 == M(new double[] { 2, 4 }, new double[] { 6, 8 }));
		Assert.True(a / 2 == M(new double[] { 0.5, 1 }, new double[] { 1.5, 2 }));
		// Row by column: 1*5 + 2*7 = 19, 1*6 + 2*8 = 22, 3*5 + 4*7 = 43 and 3*6 + 4*8 = 50.
		Assert.True(a * b == M(new double[] { 19, 22 }, new double[] { 43, 50 }));
		Assert.True(a * Matrix.Identity(2, 2) == a);
		Assert.True(a.Transpose() == M(new double[] { 1, 3 }, new double[] { 2, 4 }));
		Assert.Equal(-2.0, a.Determinant());
		Assert.True(a.Cofactor() == M(new double[] { 4, -3 }, new double[] { -2, 1 }));
		// This equals the transposed cofactor matrix (4, -2; -3, 1) divided by the determinant -2.
		Assert.True(a.Inverse() == M(new double[] { -2, 1 }, new double[] { 1.5, -0.5 }));
		Assert.Equal("[ 1.00, 2.00]\r\n[ 3.00, 4.00]", a.ToString());
	}

	[Fact]
	public void DeterminantAndInverseOfAThreeByThree()
	{
		// Row zero holds a 0, whose minor the expansion skips.
		Matrix a = M(new double[] { 2, 0, 1 }, new double[] { 1, 3, 2 }, new double[] { 1, 1, 2 });
		// Expanding along row zero: 2*(3*2 - 2*1) + 1*(1*1 - 3*1) = 8 - 2 = 6.
		Assert.Equal(6.0, a.Determinant(), 12);
		Matrix product = a * a.Inverse();
		for (int i = 0; i < 3; i++)
			for (int j = 0; j < 3; j++)
				Assert.Equal(i == j ? 1.0 : 0.0, product[i, j], 12);
		// A 1x1 matrix has the one cofactor 1, so its inverse is the reciprocal.
		Assert.True(new Matrix(1, 1, 4).Inverse() == new Matrix(1, 1, 0.25));
	}

	[Fact]
	public void SubMatricesInAllThreeForms()
	{
		Matrix a = M(new double[] { 1, 2, 3 }, new double[] { 4, 5, 6 }, new double[] { 7, 8, 9 });
		// The four-number form takes rows 1 to 2 and columns 0 to 1, both ends included.
		Assert.True(a.SubMatrix(1, 0, 2, 1) == M(new double[] { 4, 5 }, new double[] { 7, 8 }));
		Assert.True(a.SubMatrix(1, 1) == M(new double[] { 1, 3 }, new double[] { 7, 9 }));
		// The index-array form keeps rows 2 then 0, in the order given, and column 1.
		Assert.True(a.SubMatrix(new[] { 2, 0 }, new[] { 1 }) == M(new double[] { 8 }, new double[] { 2 }));
		Assert.Throws<IndexOutOfRangeException>(() => a.SubMatrix(2, 0, 3, 1));
		Assert.Throws<IndexOutOfRangeException>(() => a.SubMatrix(new[] { 3 }, new[] { 0 }));
	}

	[Fact]
	public void ShapeErrors()
	{
		Matrix square = new Matrix(2, 2, 1);
		Matrix wide = new Matrix(2, 3, 1);
		Assert.Throws<ArgumentException>(() => new Matrix(new[] { new double[] { 1, 2 }, new double[] { 3 } }));
		Assert.Throws<ArgumentException>(() => square + wide);
		Assert.Throws<ArgumentException>(() => square - wide);
		// A 2x3 times a 2x2 has inner sizes 3 and 2, and this mismatch throws
		// IndexOutOfRangeException, not ArgumentException.
		Assert.Throws<IndexOutOfRangeException>(() => wide * square);
		Assert.Throws<ArgumentOutOfRangeException>(() => wide.Determinant());
		Assert.Throws<ArgumentOutOfRangeException>(() => wide.Cofactor());
		// All ones is singular.
		Assert.Throws<ArgumentOutOfRangeException>(() => square.Inverse());
	}

	[Fact]
	public void EqualityComparesShapeAndEveryValue()
	{
		Matrix a = new Matrix(2, 2, 1);
		Matrix b = (Matrix)a.Clone();
		Assert.True(a == b);
		Assert.Equal(a.GetHashCode(), b.GetHashCode());
		// Clone gives an independent copy: changing b leaves a unchanged.
		b[1, 1] = 2;
		Assert.True(a != b);
		Assert.Equal(1.0, a[1, 1]);
		Assert.False(a.Equals(new Matrix(2, 3, 1)));
		Assert.False(a.Equals(null) || a.Equals("a") || a == null);
		Assert.True(a != null && (Matrix)null == null);
	}
}
