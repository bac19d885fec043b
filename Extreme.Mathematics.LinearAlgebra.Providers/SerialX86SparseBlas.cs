/*
 * Sparse BLAS routines for compressed sparse column data, each forwarding its call to
 * CompressedSparseColumn. Dcscmv reuses the same Multiply path as Dcscmm by treating the vector as
 * a one-column matrix. Dcscsv passes its arguments to Solve unchanged.
 */
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.LinearAlgebra.Providers
{
	public sealed class SerialX86SparseBlas : SparseBlas
	{
		public SerialX86SparseBlas()
		{
		}

		public sealed override void Dcscmv(TransposeOperation transA, int m, int k, double alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, double[] a, int[] indx, int[] pntrb, int[] pntre, double[] x, int xOffset, int incx, double beta, double[] y, int yOffset, int incy)
		{
			// Calls Multiply with n = 1 and passes incx where Dcscmm passes 1 for B. It passes 0
			// where Dcscmm passes ldb, and does the same with incy and 0 for y.
			CompressedSparseColumn.Multiply(transA, m, 1, k, alpha, structure, triangleMode, diagonalMode, a, indx, pntrb, pntre, x, xOffset, incx, 0, beta, y, yOffset, incy, 0);
		}

		public sealed override void Dcscsv(TransposeOperation transA, int m, double alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, double[] a, int[] indx, int[] pntrb, int[] pntre, double[] x, int xOffset, int incx, double[] y, int yOffset, int incy)
		{
			CompressedSparseColumn.Solve(transA, m, alpha, structure, triangleMode, diagonalMode, a, indx, pntrb, pntre, x, xOffset, incx, y, yOffset, incy);
		}

		public sealed override void Dcscmm(TransposeOperation transA, int m, int n, int k, double alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, double[] a, int[] indx, int[] pntrb, int[] pntre, double[] b, int bOffset, int ldb, double beta, double[] c, int cOffset, int ldc)
		{
			// Passes a fixed 1 in the slots where Dcscmv passes incx and incy. It passes the
			// leading dimensions ldb and ldc in the slots where Dcscmv passes 0.
			CompressedSparseColumn.Multiply(transA, m, n, k, alpha, structure, triangleMode, diagonalMode, a, indx, pntrb, pntre, b, bOffset, 1, ldb, beta, c, cOffset, 1, ldc);
		}
	}
}
