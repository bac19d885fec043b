/*
 * Tests the double and single sparse BLAS on one 3-by-3 matrix: multiply, triangular solve and
 * matrix product, then transpose, symmetric and unit-diagonal modes and strided access. Each
 * expected vector is traced from the matrix in the first comment.
 */
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Providers;
using Xunit;

namespace Extreme.Tests
{
	public class SparseBlasTests
	{
		// A = [[2, 0, 1], [1, 3, 0], [0, 4, 5]] in zero-based compressed sparse column form.
		static readonly double[] A = { 2, 1, 3, 4, 1, 5 };
		/// <summary>
		/// The same values in single precision for the Scsc calls.
		/// </summary>
		static readonly float[] SingleA = { 2, 1, 3, 4, 1, 5 };
		/// <summary>
		/// Rows gives each stored value's row; column c spans entries Begin[c] to End[c]-1, so
		/// column 1 holds 3 at row 1 and 4 at row 2.
		/// </summary>
		static readonly int[] Rows = { 0, 1, 1, 2, 0, 2 }, Begin = { 0, 2, 4 }, End = { 2, 4, 6 };
		const TransposeOperation N = TransposeOperation.NoTranspose, T = TransposeOperation.Transpose;
		const MatrixStructure General = MatrixStructure.General;
		const MatrixTriangleMode Upper = MatrixTriangleMode.Upper, Lower = MatrixTriangleMode.Lower;
		const MatrixDiagonalMode NonUnit = MatrixDiagonalMode.NonUnit, Unit = MatrixDiagonalMode.Unit;

		[Fact]
		public void ProvidersHandOutTheirParts()
		{
			var provider = new SerialX86LinearAlgebraProvider();
			Assert.IsType<SerialX86BlasLevel1>(provider.BlasLevel1);
			Assert.IsType<SerialX86Lapack>(provider.Lapack);
			Assert.IsType<SerialX86ComplexBlasLevel3>(provider.ComplexBlasLevel3);
			Assert.IsType<SerialX86SparseBlas>(provider.SparseBlas);
			Assert.Null(provider.ComplexSparseBlas);
			var single = new SerialX86SingleLinearAlgebraProvider();
			Assert.IsType<SerialX86SingleBlasLevel2>(single.BlasLevel2);
			Assert.IsType<NativeComplexLapack>(single.ComplexLapack);
			Assert.IsType<SerialX86SingleSparseBlas>(single.SparseBlas);
			Assert.Null(single.ComplexSparseBlas);
		}

		[Fact]
		public void DoubleMultiplySolveAndMatrixProduct()
		{
			var blas = new SerialX86LinearAlgebraProvider().SparseBlas;
			double[] y = { 1, 1, 1 };
			// A*(1, 2, 3) = (5, 7, 23); times 2 plus the old y of ones gives (11, 15, 47).
			blas.Dcscmv(N, 3, 3, 2.0, General, Upper, NonUnit, A, Rows, Begin, End, new double[] { 1, 2, 3 }, 0, 1, 1.0, y, 0, 1);
			Assert.Equal(new double[] { 11, 15, 47 }, y);

			// The lower triangle [[2, 0, 0], [1, 3, 0], [0, 4, 5]] times (1, 1, 1) is (2, 4, 9).
			blas.Dcscsv(N, 3, 1.0, MatrixStructure.Triangular, Lower, NonUnit, A, Rows, Begin, End, new double[] { 2, 4, 9 }, 0, 1, y, 0, 1);
			Assert.Equal(new double[] { 1, 1, 1 }, y);

			double[] c = { 7, 7, 7, 7, 7, 7 };
			// B's columns are (1, 0, 1) and (0, 1, 1); beta 0 discards the 7s, and A maps them to
			// (3, 1, 5) and (1, 3, 9).
			blas.Dcscmm(N, 3, 2, 3, 1.0, General, Upper, NonUnit, A, Rows, Begin, End, new double[] { 1, 0, 1, 0, 1, 1 }, 0, 3, 0.0, c, 0, 3);
			Assert.Equal(new double[] { 3, 1, 5, 1, 3, 9 }, c);
		}

		[Fact]
		public void SingleMultiplySolveAndMatrixProduct()
		{
			var blas = new SerialX86SingleLinearAlgebraProvider().SparseBlas;
			float[] y = { 1, 1, 1 };
			blas.Scscmv(N, 3, 3, 2f, General, Upper, NonUnit, SingleA, Rows, Begin, End, new float[] { 1, 2, 3 }, 0, 1, 1f, y, 0, 1);
			Assert.Equal(new float[] { 11, 15, 47 }, y);

			blas.Scscsv(N, 3, 1f, MatrixStructure.Triangular, Lower, NonUnit, SingleA, Rows, Begin, End, new float[] { 2, 4, 9 }, 0, 1, y, 0, 1);
			Assert.Equal(new float[] { 1, 1, 1 }, y);

			float[] c = new float[6];
			blas.Scscmm(N, 3, 2, 3, 1f, General, Upper, NonUnit, SingleA, Rows, Begin, End, new float[] { 1, 0, 1, 0, 1, 1 }, 0, 3, 0f, c, 0, 3);
			Assert.Equal(new float[] { 3, 1, 5, 1, 3, 9 }, c);
		}

		[Fact]
		public void TransposeSymmetricUnitDiagonalAndStrides()
		{
			var blas = new SerialX86SparseBlas();
			double[] x = { 1, 2, 3 }, y = new double[3];
			// A transposed times x dots each column of A with x: (2+2, 6+12, 1+15).
			blas.Dcscmv(T, 3, 3, 1.0, General, Upper, NonUnit, A, Rows, Begin, End, x, 0, 1, 0.0, y, 0, 1);
			Assert.Equal(new double[] { 4, 18, 16 }, y);

			// The upper triangle mirrored: [[2, 0, 1], [0, 3, 0], [1, 0, 5]].
			blas.Dcscmv(N, 3, 3, 1.0, MatrixStructure.Symmetric, Upper, NonUnit, A, Rows, Begin, End, x, 0, 1, 0.0, y, 0, 1);
			// (2*1+1*3, 3*2, 1*1+5*3) = (5, 6, 16).
			Assert.Equal(new double[] { 5, 6, 16 }, y);

			// The unit upper triangle [[1, 0, 1], [0, 1, 0], [0, 0, 1]], its diagonal never read.
			blas.Dcscmv(N, 3, 3, 1.0, MatrixStructure.Triangular, Upper, Unit, A, Rows, Begin, End, x, 0, 1, 0.0, y, 0, 1);
			Assert.Equal(new double[] { 4, 2, 3 }, y);
			// The transposed unit upper triangle is [[1, 0, 0], [0, 1, 0], [1, 0, 1]], which maps
			// (1, 2, 3) to (1, 2, 4), so solving returns (1, 2, 3).
			blas.Dcscsv(T, 3, 1.0, MatrixStructure.Triangular, Upper, Unit, A, Rows, Begin, End, new double[] { 1, 2, 4 }, 0, 1, y, 0, 1);
			Assert.Equal(new double[] { 1, 2, 3 }, y);

			double[] strided = { 9, 1, 9, 2, 9, 3 }, result = new double[9];
			// x is read at indices 1, 3, 5 as (1, 2, 3), and A*x = (5, 7, 23) is written at 2, 5,
			// 8; other slots are untouched.
			blas.Dcscmv(N, 3, 3, 1.0, General, Upper, NonUnit, A, Rows, Begin, End, strided, 1, 2, 0.0, result, 2, 3);
			Assert.Equal(new double[] { 0, 0, 5, 0, 0, 7, 0, 0, 23 }, result);
			// Solves the lower triangle against 2*(1, 2, 4.5) = (2, 4, 9), giving ones at the same
			// strided slots.
			blas.Dcscsv(N, 3, 2.0, MatrixStructure.Triangular, Lower, NonUnit, A, Rows, Begin, End, new double[] { 9, 1, 9, 2, 9, 4.5 }, 1, 2, result, 2, 3);
			Assert.Equal(new double[] { 0, 0, 1, 0, 0, 1, 0, 0, 1 }, result);
		}
	}
}
