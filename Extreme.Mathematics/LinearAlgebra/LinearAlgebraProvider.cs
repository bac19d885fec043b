/*
 * Declares the abstract shape of a linear algebra provider: one read-only property per routine
 * family, real and complex, dense and sparse. Of the base classes here, only SparseBlas declares
 * operations: three compressed sparse column routines on double arrays. The others are empty. A
 * concrete provider overrides each property to return its own routine set.
 */
namespace Extreme.Mathematics.LinearAlgebra
{
	public abstract class BlasLevel1 { }
	public abstract class BlasLevel2 { }
	public abstract class BlasLevel3 { }
	public abstract class Lapack { }
	public abstract class ComplexBlasLevel1 { }
	public abstract class ComplexBlasLevel2 { }
	public abstract class ComplexBlasLevel3 { }
	public abstract class ComplexLapack { }
	public abstract class ComplexSparseBlas { }

	/// <summary>
	/// In the single-precision counterparts these arguments go straight to CompressedSparseColumn.
	/// There, indx holds row indices, and the entries of column j run from pntrb[j] up to pntre[j]
	/// in both a and indx.
	/// </summary>
	public abstract class SparseBlas
	{
		public abstract void Dcscmv(TransposeOperation transA, int m, int k, double alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, double[] a, int[] indx, int[] pntrb, int[] pntre, double[] x, int xOffset, int incx, double beta, double[] y, int yOffset, int incy);

		public abstract void Dcscsv(TransposeOperation transA, int m, double alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, double[] a, int[] indx, int[] pntrb, int[] pntre, double[] x, int xOffset, int incx, double[] y, int yOffset, int incy);

		public abstract void Dcscmm(TransposeOperation transA, int m, int n, int k, double alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, double[] a, int[] indx, int[] pntrb, int[] pntre, double[] b, int bOffset, int ldb, double beta, double[] c, int cOffset, int ldc);
	}

	public abstract class LinearAlgebraProvider
	{
		public abstract BlasLevel1 BlasLevel1 { get; }
		public abstract BlasLevel2 BlasLevel2 { get; }
		public abstract BlasLevel3 BlasLevel3 { get; }
		public abstract Lapack Lapack { get; }
		public abstract SparseBlas SparseBlas { get; }
		public abstract ComplexBlasLevel1 ComplexBlasLevel1 { get; }
		public abstract ComplexBlasLevel2 ComplexBlasLevel2 { get; }
		public abstract ComplexBlasLevel3 ComplexBlasLevel3 { get; }
		public abstract ComplexLapack ComplexLapack { get; }
		public abstract ComplexSparseBlas ComplexSparseBlas { get; }
	}
}
