/*
 * Declares the single-precision back end: a provider hands out abstract parts for real and complex
 * BLAS levels 1 to 3, LAPACK and sparse BLAS. Only the real sparse BLAS declares operations, each
 * on a compressed-sparse-column matrix.
 */
namespace Extreme.Mathematics.LinearAlgebra
{
	public abstract class SingleBlasLevel1 { }
	public abstract class SingleBlasLevel2 { }
	public abstract class SingleBlasLevel3 { }
	public abstract class SingleLapack { }
	public abstract class SingleComplexBlasLevel1 { }
	public abstract class SingleComplexBlasLevel2 { }
	public abstract class SingleComplexBlasLevel3 { }
	public abstract class SingleComplexLapack { }
	public abstract class SingleComplexSparseBlas { }

	public abstract class SingleSparseBlas
	{
		/// <summary>
		/// y = alpha*op(A)*x + beta*y; a holds the values, indx their rows, and pntrb/pntre each
		/// column's span in a.
		/// </summary>
		public abstract void Scscmv(TransposeOperation transA, int m, int k, float alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, float[] a, int[] indx, int[] pntrb, int[] pntre, float[] x, int xOffset, int incx, float beta, float[] y, int yOffset, int incy);

		/// <summary>
		/// Solves op(A)*y = alpha*x for triangular A, with x and y read and written at their
		/// offsets and strides.
		/// </summary>
		public abstract void Scscsv(TransposeOperation transA, int m, float alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, float[] a, int[] indx, int[] pntrb, int[] pntre, float[] x, int xOffset, int incx, float[] y, int yOffset, int incy);

		/// <summary>
		/// C = alpha*op(A)*B + beta*C, with B and C column-major and leading dimensions ldb and
		/// ldc.
		/// </summary>
		public abstract void Scscmm(TransposeOperation transA, int m, int n, int k, float alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, float[] a, int[] indx, int[] pntrb, int[] pntre, float[] b, int bOffset, int ldb, float beta, float[] c, int cOffset, int ldc);
	}

	public abstract class SingleLinearAlgebraProvider
	{
		public abstract SingleBlasLevel1 BlasLevel1 { get; }
		public abstract SingleBlasLevel2 BlasLevel2 { get; }
		public abstract SingleBlasLevel3 BlasLevel3 { get; }
		public abstract SingleLapack Lapack { get; }
		public abstract SingleSparseBlas SparseBlas { get; }
		public abstract SingleComplexBlasLevel1 ComplexBlasLevel1 { get; }
		public abstract SingleComplexBlasLevel2 ComplexBlasLevel2 { get; }
		public abstract SingleComplexBlasLevel3 ComplexBlasLevel3 { get; }
		public abstract SingleComplexLapack ComplexLapack { get; }
		public abstract SingleComplexSparseBlas ComplexSparseBlas { get; }
	}
}
