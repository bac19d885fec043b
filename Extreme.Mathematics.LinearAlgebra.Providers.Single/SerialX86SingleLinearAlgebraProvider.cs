/*
 * Supplies single-precision linear algebra through one provider object that builds its routine
 * sets once in its constructor and hands them out through read-only property overrides. Real
 * routines come from the SerialX86 classes and complex ones from the Native classes. All of these
 * except the sparse one add nothing to their base classes. The sparse routines widen the float
 * arrays to double, run the shared CompressedSparseColumn code, and narrow the output array back
 * into the caller's float array. The arithmetic therefore happens in double and rounds to float
 * once, at the end.
 */
using System;

namespace Extreme.Mathematics.LinearAlgebra.Providers
{
    public sealed class SerialX86SingleLinearAlgebraProvider : SingleLinearAlgebraProvider
    {
        private SingleBlasLevel1 blasLevel1;
        private SingleBlasLevel2 blasLevel2;
        private SingleBlasLevel3 blasLevel3;
        private SingleLapack lapack;
        private SingleSparseBlas sparseBlas;
        private SingleComplexBlasLevel1 complexBlasLevel1;
        private SingleComplexBlasLevel2 complexBlasLevel2;
        private SingleComplexBlasLevel3 complexBlasLevel3;
        private SingleComplexLapack complexLapack;
        private SingleComplexSparseBlas complexSparseBlas;

        /// <summary>
        /// Each field is assigned once here and never reassigned, so every property returns the
        /// same instance for the life of the provider.
        /// </summary>
        public SerialX86SingleLinearAlgebraProvider()
            : base()
        {
            this.blasLevel1 = new SerialX86SingleBlasLevel1();
            this.blasLevel2 = new SerialX86SingleBlasLevel2();
            this.blasLevel3 = new SerialX86SingleBlasLevel3();
            this.lapack = new SerialX86SingleLapack();
            this.sparseBlas = new SerialX86SingleSparseBlas();

            this.complexBlasLevel1 = new NativeComplexBlasLevel1();
            this.complexBlasLevel2 = new NativeComplexBlasLevel2();
            this.complexBlasLevel3 = new NativeComplexBlasLevel3();
            this.complexLapack = new NativeComplexLapack();
            // No complex sparse routine set is created, so ComplexSparseBlas returns null and
            // callers must check it before use.
            this.complexSparseBlas = null;
        }

        #region ILinearAlgebraProvider<float> Members

        public override SingleBlasLevel1 BlasLevel1
        {
            get { return blasLevel1; }
        }

        public override SingleBlasLevel2 BlasLevel2
        {
            get { return blasLevel2; }
        }

        public override SingleBlasLevel3 BlasLevel3
        {
            get { return blasLevel3; }
        }

        public override SingleLapack Lapack
        {
            get { return lapack; }
        }

        public override SingleSparseBlas SparseBlas
        {
            get { return sparseBlas; }
        }

        #endregion

        #region ILinearAlgebraProvider<Complex> Members

        public override SingleComplexBlasLevel1 ComplexBlasLevel1
        {
            get { return complexBlasLevel1; }
        }

        public override SingleComplexBlasLevel2 ComplexBlasLevel2
        {
            get { return complexBlasLevel2; }
        }

        public override SingleComplexBlasLevel3 ComplexBlasLevel3
        {
            get { return complexBlasLevel3; }
        }

        public override SingleComplexLapack ComplexLapack
        {
            get { return complexLapack; }
        }

        public override SingleComplexSparseBlas ComplexSparseBlas
        {
            get { return complexSparseBlas; }
        }

        #endregion
    }
    public sealed class NativeComplexBlasLevel1
        : SingleComplexBlasLevel1
    {
        public NativeComplexBlasLevel1()
            : base()
        {
        }
    }
    public sealed class NativeComplexBlasLevel2
        : SingleComplexBlasLevel2
    {
        public NativeComplexBlasLevel2()
            : base()
        {
        }
    }
    public sealed class NativeComplexBlasLevel3
        : SingleComplexBlasLevel3
    {
        public NativeComplexBlasLevel3()
            : base()
        {
        }
    }

    public sealed class NativeComplexLapack
        : SingleComplexLapack
    {
        public NativeComplexLapack()
            : base()
        {
        }
    }
    public sealed class SerialX86SingleBlasLevel1
        : SingleBlasLevel1
    {
        public SerialX86SingleBlasLevel1()
            : base()
        {
        }
    }
    public sealed class SerialX86SingleBlasLevel2
        : SingleBlasLevel2
    {
        public SerialX86SingleBlasLevel2()
            : base()
        {
        }
    }
    public sealed class SerialX86SingleBlasLevel3
        : SingleBlasLevel3
    {
        public SerialX86SingleBlasLevel3()
            : base()
        {
        }
    }
    public sealed class SerialX86SingleLapack
        : SingleLapack
    {
        public SerialX86SingleLapack()
            : base()
        {
        }
    }
    public sealed class SerialX86SingleSparseBlas
        : SingleSparseBlas
    {
        public SerialX86SingleSparseBlas()
            : base()
        {
        }

        /// <summary>
        /// This is the matrix-vector form of Multiply: the vector is treated as a matrix with one
        /// column. So n is 1, the column strides are 0, and the element steps come from incx and
        /// incy. With transA Transpose and m = 3, k = 2, Multiply scales and fills k = 2 entries of
        /// y.
        /// </summary>
        public override void Scscmv(TransposeOperation transA, int m, int k, float alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, float[] a, int[] indx, int[] pntrb, int[] pntre, float[] x, int xOffset, int incx, float beta, float[] y, int yOffset, int incy)
        {
            // The whole of y is widened, not just its strided elements. Elements the routine skips
            // go from float to double and back unchanged, since every float is exactly
            // representable as a double.
            double[] result = ToDouble(y);
            CompressedSparseColumn.Multiply(transA, m, 1, k, alpha, structure, triangleMode, diagonalMode, ToDouble(a), indx, pntrb, pntre, ToDouble(x), xOffset, incx, 0, beta, result, yOffset, incy, 0);
            CopyBack(result, y);
        }

        /// <summary>
        /// Triangular solve: the result overwrites y at yOffset with step incy, and no beta is
        /// involved. x is read from a double copy, so the caller's x is never written.
        /// </summary>
        public override void Scscsv(TransposeOperation transA, int m, float alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, float[] a, int[] indx, int[] pntrb, int[] pntre, float[] x, int xOffset, int incx, float[] y, int yOffset, int incy)
        {
            double[] result = ToDouble(y);
            CompressedSparseColumn.Solve(transA, m, alpha, structure, triangleMode, diagonalMode, ToDouble(a), indx, pntrb, pntre, ToDouble(x), xOffset, incx, result, yOffset, incy);
            CopyBack(result, y);
        }

        public override void Scscmm(TransposeOperation transA, int m, int n, int k, float alpha, MatrixStructure structure, MatrixTriangleMode triangleMode, MatrixDiagonalMode diagonalMode, float[] a, int[] indx, int[] pntrb, int[] pntre, float[] b, int bOffset, int ldb, float beta, float[] c, int cOffset, int ldc)
        {
            double[] result = ToDouble(c);
            // B and C are column-major: element (i, j) sits at offset + i + j*ld, so the element
            // step passed is 1 and ldb, ldc are the column strides.
            CompressedSparseColumn.Multiply(transA, m, n, k, alpha, structure, triangleMode, diagonalMode, ToDouble(a), indx, pntrb, pntre, ToDouble(b), bOffset, 1, ldb, beta, result, cOffset, 1, ldc);
            CopyBack(result, c);
        }

        private static double[] ToDouble(float[] values)
        {
            // Returns a new array of the same length, which CopyBack relies on to index both
            // arrays with one counter.
            return Array.ConvertAll(values, value => (double)value);
        }

        private static void CopyBack(double[] values, float[] target)
        {
            for (int i = 0; i < target.Length; i++)
                target[i] = (float)values[i];
        }
    }
}
