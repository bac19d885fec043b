using System;
using System.Collections.Generic;

namespace Extreme.Mathematics.LinearAlgebra
{
	// The sparse BLAS routines on a zero-based compressed sparse column matrix A, shared by the double and single precision providers.
	public static class CompressedSparseColumn
	{
		// Calls entry(row, column, value) for each element of op(A) that structure, triangleMode and diagonalMode leave; A is m by k.
		private static void ForEachEntry(TransposeOperation transA, int m, int k, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, double[] a, int[] indx, int[] pntrb, int[] pntre, Action<int, int, double> entry)
		{
			bool transpose = transA == TransposeOperation.Transpose;
			bool unit = structure == MatrixStructure.Triangular && diagonalMode == MatrixDiagonalMode.Unit;
			for (int j = 0; j < k; j++)
			{
				for (int p = pntrb[j]; p < pntre[j]; p++)
				{
					int i = indx[p];
					if (structure != MatrixStructure.General && (triangleMode == MatrixTriangleMode.Upper ? i > j : i < j))
						continue;
					if (unit && i == j)
						continue;
					if (transpose) entry(j, i, a[p]); else entry(i, j, a[p]);
					if (structure == MatrixStructure.Symmetric && i != j)
					{
						if (transpose) entry(i, j, a[p]); else entry(j, i, a[p]);
					}
				}
			}
			if (unit)
			{
				for (int i = 0; i < Math.Min(m, k); i++)
					entry(i, i, 1.0);
			}
		}

		// C := alpha*op(A)*B + beta*C, A m by k, B with n columns; element (i, j) of B is b[bOffset + i*incb + j*ldb], of C likewise.
		public static void Multiply(TransposeOperation transA, int m, int n, int k, double alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, double[] a, int[] indx, int[] pntrb, int[] pntre, double[] b, int bOffset, int incb, int ldb, double beta, double[] c, int cOffset, int incc, int ldc)
		{
			int rows = transA == TransposeOperation.Transpose ? k : m;
			for (int j = 0; j < n; j++)
				for (int i = 0; i < rows; i++)
					c[cOffset + i * incc + j * ldc] *= beta;
			ForEachEntry(transA, m, k, structure, triangleMode, diagonalMode, a, indx, pntrb, pntre, (row, column, value) =>
			{
				for (int j = 0; j < n; j++)
					c[cOffset + row * incc + j * ldc] += alpha * value * b[bOffset + column * incb + j * ldb];
			});
		}

		// Solves op(A)*y = alpha*x for y, A m by m triangular.
		public static void Solve(TransposeOperation transA, int m, double alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, double[] a, int[] indx, int[] pntrb, int[] pntre, double[] x, int xOffset, int incx, double[] y, int yOffset, int incy)
		{
			bool lower = (triangleMode == MatrixTriangleMode.Lower) != (transA == TransposeOperation.Transpose);
			var columns = new List<KeyValuePair<int, double>>[m];
			var diagonal = new double[m];
			for (int j = 0; j < m; j++)
				columns[j] = new List<KeyValuePair<int, double>>();
			ForEachEntry(transA, m, m, structure, triangleMode, diagonalMode, a, indx, pntrb, pntre, (row, column, value) =>
			{
				if (row == column)
					diagonal[row] += value;
				else if (row > column == lower)
					columns[column].Add(new KeyValuePair<int, double>(row, value));
			});
			for (int i = 0; i < m; i++)
				y[yOffset + i * incy] = alpha * x[xOffset + i * incx];
			for (int step = 0; step < m; step++)
			{
				int j = lower ? step : m - 1 - step;
				double yj = y[yOffset + j * incy] /= diagonal[j];
				foreach (var entry in columns[j])
					y[yOffset + entry.Key * incy] -= entry.Value * yj;
			}
		}
	}
}
