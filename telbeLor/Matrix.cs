namespace telbeLor
{
	using System;

	/// <summary>
	/// Matrix based class providing containment of a Matrix as well as various
	/// methods to compute a linear matrix algebra.
	/// </summary>
	public class Matrix : ICloneable  //advanced/r/w access to matrix
	{
		/// <summary>
		/// The matrix is stored as jagged rows; the array-based constructor keeps the caller's
		/// array without copying, so later outside changes show through.
		/// </summary>
		private double[][] dmA;

		private int M = 0;
		private int N = 0;

		#region Clone Members

		public object Clone()
		{
			Matrix oClone = new Matrix(M, N);
			for (int i = 0; i < M; i++)
			{
				for (int j = 0; j < N; j++)
					oClone[i, j] = this[i, j];
			}
			return oClone;
		}
		#endregion

		#region Constructors
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iM">Number of rows in the matrix</param>
		/// <param name="iN">Number of columns in the matrix</param>
		public Matrix(int iM, int iN)
		{
			M = iM;
			N = iN;
			dmA = new double[M][];
			for (int i = 0; i < M; i++)
				dmA[i] = new double[N];
		}

		/// <summary>
		/// Constructor, filling the array with an initial matrix value
		/// </summary>
		/// <param name="iM">Number of rows</param>
		/// <param name="iN">Number of columns</param>
		/// <param name="dFill">Value to fill matrix array with</param>
		public Matrix(int iM, int iN, double dFill)
		{
			M = iM;
			N = iN;

			dmA = new double[M][];		// Prepare matrix			
			for (int i = 0; i < M; i++)
				dmA[i] = new double[N];

			// Now fill it the array with dFill
			for (int i = 0; i < M; i++)
			{
				for (int j=0; j < N; j++)
					dmA[i][j] = dFill;
			}
		}

		/// <summary>
		/// Generate a matrix by calling this constructor passing a prepared [][] double
		/// array to it.  However, each row in the array must have the same number of values.
		/// </summary>
		/// <param name="dmMatrix">[][] Double array</param>
		public Matrix(double[][] dmMatrix)
		{
			M = dmMatrix.Length;
			// Reading row zero throws when the array has no rows.
			N = dmMatrix[0].Length;
			for (int i = 0; i < M; i++)										//Go through rows checking to make
				if (dmMatrix[i].Length != N)//sure that each is the same size
					throw new ArgumentException("All rows must have the same length.");
			dmA = dmMatrix;											//Store the matrix
		}

		#endregion

		#region Array Manipulation and Access

		/// <summary>
		/// Read the specified values from the matrix.  Used by MathEngine to do basic matrix
		/// manipulation
		/// </summary>
		public virtual double this[int iRow, int iCol]
		{
			get
			{
				// There are no bounds checks of its own; bad indices throw
				// IndexOutOfRangeException from the array.
				return dmA[iRow][iCol];
			}
			set
			{
				dmA[iRow][iCol] = value;
			}
		}

		#endregion

		#region Private Methods

		/// <summary>
		/// Only the sizes must match; this is used by Add and Subtract but not by Multiply.
		/// </summary>
		private static void checkDimensions(Matrix oA, Matrix oB)		//throws exception if wrong size
		{
			if (oA.Rows != oB.Rows || oA.Cols != oB.Cols)
				throw new ArgumentException(string.
					Format("Matrix dimensions do not agree: [{0}, {1}] and [{2}, {3}]",
					oA.Rows, oA.Cols, oB.Rows, oB.Cols));
		}
		#endregion

		#region Public Methods

		public override string ToString()
		{
			return ToString("0.00");
		}

		/// <summary>
		/// Return a formatted string representing the data contained in the Matrix
		/// <param name="sFormat">Format string defining the format for the return values</param>
		/// </summary>
		public string ToString(string sFormat)
		{
			int i, j;
			int maxLen = 0;
			// Formatting is done twice, first to find the widest cell so that columns line up.
			string e = "";
			string sOut = "";

			for (i = 0; i < M; i++)					// 1st Find Max String Length (prettify)
			{
				for (j = 0; j < N; j++)
				{
					e = dmA[i][j].ToString(sFormat);
					if (e.Length > maxLen) maxLen = e.Length;
				}
			}

			for (i = 0; i < M; i++)					// Now Write String Out to Output
			{
				sOut += "[";
				for (j = 0; j < N; j++)
				{
					e = dmA[i][j].ToString(sFormat);
					e = e.PadLeft(maxLen + 1, ' ');
					sOut += e + ",";
				}
				// Drops the trailing comma after the last cell of the row.
				sOut = sOut.Substring(0, sOut.Length - 1);
				sOut += "]\r\n";
			}

			// On a matrix with no rows, sOut is empty and Substring throws.
			return sOut.Substring(0, sOut.Length - 2);  //remove final \r\n
		}

		/// <summary>
		/// Get the number of rows that the matrix holds
		/// </summary>
		public virtual int Rows
		{
			get
			{
				return M;
			}
		}

		/// <summary>
		/// Get the number of columns that the matrix holds
		/// </summary>

		public virtual int Cols
		{
			get
			{
				return N;
			}
		}
		#endregion

		#region Submatrices

		//The three flavors of sub-matrix
		/// <summary>
		/// Returns a sub-matrix of the current matrix containing the specified rows in the
		/// <param name="iRowStart">Row at which to begin</param>
		/// <param name="iColStart">Column at which to begin</param
		/// <param name="iRowEnd">Row at which to end</param
		/// <param name="iColEnd">Column at which to end</param
		/// </summary>
		public virtual Matrix SubMatrix(int iRowStart, int iColStart, int iRowEnd, int iColEnd)
		{
			int i, j;

			// The end indices are inclusive: rows 1..2 give a matrix with 2 rows.
			Matrix A = new Matrix(iRowEnd - iRowStart + 1, iColEnd - iColStart + 1);
			try
			{
				for (i = iRowStart; i <= iRowEnd; i++)
				{
					for (j = iColStart; j <= iColEnd; j++)
						A[i - iRowStart, j - iColStart] = dmA[i][j];
				}
			}
			catch (IndexOutOfRangeException e)
			{
				throw new IndexOutOfRangeException("Submatrix indices out of range", e);
			}
			return A;
		}

		/// <summary>
		/// Returns a sub-matrix of the current matrix containing all rows except the specified
		/// exclusion row and column.
		/// <param name="iRowExc">Row to exclude</param
		/// <param name="iColExc">Column to exclude</param
		/// </summary>
		public virtual Matrix SubMatrix(int iRowExc, int iColExc)
		{
			int i;
			int[] oOne, oTwo;

			// Builds the minor used by the determinant and cofactors, with one row and one column
			// removed.
			Matrix A = new Matrix(M - 1, N - 1);
			try
			{
				oOne = new int[M - 1];
				for (i = 0; i < iRowExc; i++)
					oOne[i] = i;

				// Rows after the excluded one shift down by one so the index arrays stay packed.
				for (i = iRowExc + 1; i < M; i++)
					oOne[i - 1] = i;

				oTwo = new int[N - 1];

				for (i = 0; i < iColExc; i++)
					oTwo[i] = i;

				for (i = iColExc + 1; i < N; i++)
					oTwo[i - 1] = i;

				A = SubMatrix(oOne, oTwo);
			}
			catch (IndexOutOfRangeException e)
			{
				throw new IndexOutOfRangeException("Submatrix indices out of range", e);
			}
			return A;
		}
		/// <summary>
		/// Returns a sub-matrix of the current matrix whose rows and columns are defined by the
		/// supplied arrays
		/// <param name="iRows">Rows to include in new matrix</param
		/// <param name="iCols">Columns to include in new matrix</param
		/// </summary>
		public virtual Matrix SubMatrix(int[] iRows, int[] iCols)
		{
			int i, j;
			Matrix A = new Matrix(iRows.Length, iCols.Length);
			try
			{
				for (i = 0; i < iRows.Length; i++)
				{
					for (j = 0; j < iCols.Length; j++)
						A[i, j] = dmA[iRows[i]][iCols[j]];
				}
			}
			catch (IndexOutOfRangeException e)
			{
				throw new IndexOutOfRangeException("Submatrix indices out of range", e);
			}
			return A;
		}
		
		#endregion

		#region Matrix Algebra Methods

		/// <summary>
		/// Returns the current matrix tranposed (Rows - Cols)
		/// </summary>
		public virtual Matrix Transpose()
		{
			int i, j;
			Matrix A = new Matrix(N, M);
			for (i = 0; i < M; i++)
			{
				for (j = 0; j < N; j++)
					A[j, i] = dmA[i][j];
			}
			return A;
		}
		#endregion

		#region Overridden Operator Methods

		public static bool operator ==(Matrix oA, Matrix oB)
		{
			// Two nulls are equal and one null is unequal; otherwise Equals compares the entries.
			return object.Equals(oA, oB);
		}

		public override bool Equals(object oA)
		{
			int i, j;
			// Null or anything other than a Matrix is unequal.
			Matrix oC = oA as Matrix;
			if ((object)oC == null || oC.Rows != this.Rows || oC.Cols != this.Cols)
				return false;
			else
			{
				for (i = 0; i < oC.Rows; i++)
				{
					for (j = 0; j < oC.Cols; j++)
						if (oC[i, j] != dmA[i][j]) return false;
				}
				return true;
			}
		}

		public static bool operator !=(Matrix oA, Matrix oB)
		{
			return !object.Equals(oA, oB);
		}

		public override int GetHashCode()
		{
			// The hash comes from the "0.00" text, so equal matrices hash alike, but matrices that
			// differ only beyond two decimals collide.
			return this.ToString().GetHashCode();
		}

		public static Matrix operator +(Matrix oA, Matrix oB)
		{
			return Add(oA, oB);
		}

		public static Matrix Add(Matrix oA, Matrix oB)
		{
			checkDimensions(oA, oB);
			int i, j;
			Matrix oC = new Matrix(oA.Rows, oA.Cols);
			for (i = 0; i < oA.Rows; i++)
			{
				for (j = 0; j < oA.Cols; j++)
					oC[i, j] = oA[i, j] + oB[i, j];
			}
			return oC;
		}

		public static Matrix operator -(Matrix oA, Matrix oB)
		{
			return Subtract(oA, oB);
		}

		public static Matrix Subtract(Matrix oA, Matrix oB)
		{
			checkDimensions(oA, oB);
			int i, j;
			Matrix oC = new Matrix(oA.Rows, oA.Cols);
			for (i = 0; i < oA.Rows; i++)
			{
				for (j = 0; j < oA.Cols; j++)
					oC[i, j] = oA[i, j] - oB[i, j];
			}
			return oC;
		}

		public static Matrix operator *(Matrix oA, double dB)
		{
			return Multiply(oA, dB);
		}

		public static Matrix Multiply(Matrix oA, double dB)
		{
			int i, j;
			Matrix oC = new Matrix(oA.Rows, oA.Cols);
			for (i = 0; i < oA.Rows; i++)
			{
				for (j = 0; j < oA.Cols; j++)
					oC[i, j] = oA[i, j] * dB;
			}
			return oC;
		}

		public static Matrix operator *(Matrix oA, Matrix oB)
		{
			return Multiply(oA, oB);
		}

		public static Matrix Multiply(Matrix oA, Matrix oB)
		{
			int i, j, k;
			// Each column of oA must meet a row of oB; any other pair is refused like an index error.
			if (oA.Cols != oB.Rows)
				throw new IndexOutOfRangeException("The provided matrices cannot be multipled " +
					"successfully");
			Matrix oC = new Matrix(oA.Rows, oB.Cols);
			try
			{
				for (i = 0; i < oA.Rows; i++)
				{
					for (j = 0; j < oB.Cols; j++)
					{
						oC[i, j] = 0;
						for (k = 0; k < oA.Cols; k++)
							oC[i, j] = oC[i, j] + oA[i, k] * oB[k, j];
					}
				}
			}
			catch (IndexOutOfRangeException e)
			{
				throw new IndexOutOfRangeException("The provided matrices cannot be multipled " +
					"successfully", e);
			}
			return oC;
		}

		public static Matrix operator /(Matrix oA, double dB)
		{
			return Divide(oA, dB);
		}

		public static Matrix Divide(Matrix oA, double dB)
		{
			// Division by zero yields infinities or NaN rather than an exception.
			return Multiply(oA, 1.0 / dB);
		}

		#endregion

		#region Static Methods
		/// <summary>
		/// Returns an identity matrix of the specified size
		/// </summary>
		public static Matrix Identity(int iRows, int iCols)
		{
			int i, j;
			Matrix oA = new Matrix(iRows, iCols);
			for (i = 0; i < iRows; i++)
			{
				for (j = 0; j < iCols; j++)
					oA[i, j] = (i == j) ? 1.0 : 0;
			}
			return oA;
		}
		#endregion

		#region More Matrix Manipulation

		/// <summary>
		/// Returns the determinate of the current matrix.  This is almost always used in calculating
		/// the inverse of a matrix
		/// </summary>
		public double Determinant()
		{
			int i;
			double dAns = 0.0;
			double dTemp = 0.0;

			if (M != N)
				throw new ArgumentOutOfRangeException("To calculate determinant, matrix must" +
					" be square");
			// This 1x1 case ends the recursion; expansion along row zero costs about n!
			// operations.
			if (M == 1)
				return dmA[0][0];

			for (i = 0; i < M; i++)
			{
				// Zero entries are skipped because their term adds nothing, which also saves a
				// whole recursive minor.
				if (dmA[0][i] != 0)
				{
					Matrix oTemp = SubMatrix(0, i);
					dTemp = dmA[0][i] * oTemp.Determinant();
					// The sign alternates along row zero as (-1)^(0+i).
					dTemp = dTemp * Math.Pow(-1, i);
					dAns += dTemp;
				}
			}
			return dAns;
		}

		/// <summary>
		/// Returns a cofactor matrix of the current matrix
		/// </summary>
		public Matrix Cofactor()
		{
			int i, j;
			Matrix oTemp;
			Matrix oAns = new Matrix(M, N);

			if (M != N)
				throw new ArgumentOutOfRangeException("To return a cofactor matrix, matrix " +
					"must be square");
			// The minor of a 1x1 matrix is 0x0, whose determinant is 1, so its one cofactor is 1.
			if (M == 1)
				return Identity(1, 1);
			if (M < 1)
				throw new ArgumentOutOfRangeException("Matrix must be at least 1x1 to calculate " +
					"cofactors");

			for (i = 0; i < M; i++)
			{
				for (j = 0; j < M; j++)
				{
					oTemp = SubMatrix(i, j);
					oAns[i, j] = oTemp.Determinant() * Math.Pow(-1, i + j);
				}
			}
			return oAns;
		}

		/// <summary>
		/// Returns an adjoint matrix by transposing the cofactor matrix
		/// </summary>
		public Matrix Adjoint()
		{ return this.Cofactor().Transpose(); }

		/// <summary>
		/// Returns an inverse of the current matrix calculated by using the Adjoint matrix and the
		/// determinant.
		/// </summary>
		public Matrix Inverse()
		{
			double determ = this.Determinant();
			// Exact comparison; a nearly singular matrix passes and gives huge values.
			if (determ == 0)
				throw new ArgumentOutOfRangeException("To return an inverse, the current matrix" +
					" must have a determinant other than zero");
			determ = 1.0 / determ;
			// inverse = adjoint / determinant.
			return Adjoint() * determ;
		}

		#endregion

	}
}
