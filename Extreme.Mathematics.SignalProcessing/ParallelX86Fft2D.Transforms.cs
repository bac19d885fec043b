/*
 * Computes two-dimensional FFTs of Length1 by Length2 row-major arrays through an MKL DFTI
 * descriptor created on first use. Each transform calls Commit with its direction, copies the
 * rectangular array as one contiguous block into native memory, runs DFTI out of place, and copies
 * the result out. Backward results are scaled by 1/(Length1*Length2). Unlike in the 1D class,
 * Commit does work on every transform: the descriptor and blocks are made once, but the strides
 * are set again for the direction and the descriptor is recommitted each time.
 */
namespace Extreme.Mathematics.SignalProcessing {
    // The transforms, row by row: data is copied through aligned blocks, X or cX on the signal side, cY on the coefficient side.
    public sealed unsafe partial class ParallelX86Fft2D {
        public override void ForwardTransform(double[,] x, DoubleComplex[,] y) {
            Commit(true);
            fixed (double* px = x) {
                // A rectangular array is stored contiguously by rows, so element [i, j] lands at
                // i*Length2 + j, the index the backward loops read.
                Module1.memcpy(X, px, (uint)(Length1 * Length2 * sizeof(double)));
            }
            Module1.DftiComputeForward(handle, X, cY);
            fixed (DoubleComplex* py = y) {
                // For a real transform each coefficient row holds Length2/2 + 1 values; with 4 by
                // 6 input, y receives 4 * 4 = 16 values.
                Module1.memcpy(py, cY, (uint)(Length1 * (Length2 / 2 + 1) * sizeof(DoubleComplex)));
            }
        }

        public override void BackwardTransform(DoubleComplex[,] y, double[,] x) {
            Commit(false);
            fixed (DoubleComplex* py = y) {
                Module1.memcpy(cY, py, (uint)(Length1 * (Length2 / 2 + 1) * sizeof(DoubleComplex)));
            }
            Module1.DftiComputeBackward(handle, cY, X);
            double scale = 1.0 / (Length1 * Length2);
            for (int i = 0; i < Length1; i++) {
                for (int j = 0; j < Length2; j++) {
                    x[i, j] = X[i * Length2 + j] * scale;
                }
            }
        }

        public override void ForwardTransform(DoubleComplex[,] x, DoubleComplex[,] y) {
            Commit(true);
            fixed (DoubleComplex* px = x) {
                Module1.memcpy(cX, px, (uint)(Length1 * Length2 * sizeof(DoubleComplex)));
            }
            Module1.DftiComputeForward(handle, cX, cY);
            fixed (DoubleComplex* py = y) {
                Module1.memcpy(py, cY, (uint)(Length1 * Length2 * sizeof(DoubleComplex)));
            }
        }

        public override void BackwardTransform(DoubleComplex[,] y, DoubleComplex[,] x) {
            Commit(false);
            fixed (DoubleComplex* py = y) {
                Module1.memcpy(cY, py, (uint)(Length1 * Length2 * sizeof(DoubleComplex)));
            }
            Module1.DftiComputeBackward(handle, cY, cX);
            double scale = 1.0 / (Length1 * Length2);
            for (int i = 0; i < Length1; i++) {
                for (int j = 0; j < Length2; j++) {
                    DoubleComplex c = cX[i * Length2 + j];
                    x[i, j] = new DoubleComplex(c.Re * scale, c.Im * scale);
                }
            }
        }

        // Creates and sets the descriptor and allocates the blocks on first use; then sets the strides of
        // this direction (real data and its coefficients differ in row length) and commits.
        private void Commit(bool forward) {
            if (handle == null) {
                bool real = Domain == FftDomain.Real;
                // Row length of the coefficient block: half the spectrum plus one for real data,
                // the full length for complex data.
                int columns = real ? Length2 / 2 + 1 : Length2;
                DFTI_DESCRIPTOR* descriptor;
                nint* lengths = stackalloc nint[] { Length1, Length2 };
                Module1.DftiCreateDescriptor(&descriptor, Module1.DFTI_DOUBLE, real ? Module1.DFTI_REAL : Module1.DFTI_COMPLEX, 2, lengths);
                handle = descriptor;
                Module1.DftiSetValue(handle, Module1.DFTI_PLACEMENT, Module1.DFTI_NOT_INPLACE);
                void* block;
                if (real) {
                    Module1.DftiSetValue(handle, Module1.DFTI_CONJUGATE_EVEN_STORAGE, Module1.DFTI_COMPLEX_COMPLEX);
                    X = Module1.AllocateDoubleAligned(Length1 * Length2, &block);
                } else {
                    cX = Module1.AllocateComplexAligned(Length1 * Length2, &block);
                }
                Xblock = block;
                cY = Module1.AllocateComplexAligned(Length1 * columns, &block);
                Yblock = block;
                inRowStride = Length2;
                inColumnStride = 1;
                outRowStride = columns;
                outColumnStride = 1;
            }
            // Backward swaps the arrays because its input has the coefficient layout. For real 4
            // by 6 data, forward uses input {0, 6, 1} and output {0, 4, 1}; backward uses input
            // {0, 4, 1} and output {0, 6, 1}.
            if (useStrides) {
                nint* inStrides = stackalloc nint[] { 0, inRowStride, inColumnStride };
                nint* outStrides = stackalloc nint[] { 0, outRowStride, outColumnStride };
                Module1.DftiSetValue(handle, Module1.DFTI_INPUT_STRIDES, forward ? inStrides : outStrides);
                Module1.DftiSetValue(handle, Module1.DFTI_OUTPUT_STRIDES, forward ? outStrides : inStrides);
            }
            // Recommitted on every call because the strides may have changed since the last
            // transform.
            Module1.DftiCommitDescriptor(handle);
        }

        // Frees the descriptor and the blocks; safe to call again.
        private void FreeDescriptorAndBlocks() {
            if (handle != null) {
                DFTI_DESCRIPTOR* descriptor = handle;
                // handle is cleared before the native free, so the next Commit starts again from
                // the current lengths and domain.
                handle = null;
                Module1.DftiFreeDescriptor(&descriptor);
            }
            if (Xblock != null) {
                Module1.free(Xblock);
                Xblock = null;
            }
            if (Yblock != null) {
                Module1.free(Yblock);
                Yblock = null;
            }
        }
    }
}
