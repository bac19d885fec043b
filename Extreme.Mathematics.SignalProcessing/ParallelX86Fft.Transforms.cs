/*
 * Computes one-dimensional forward and backward FFTs of length Length through an MKL DFTI
 * descriptor built on the first transform. Each transform calls Commit, copies the caller's array
 * into an aligned native block, and runs DFTI out of place between the signal block and the
 * coefficient block, then copies the result out. Backward results are divided by Length, so a
 * forward pass followed by a backward pass returns the input. Commit does nothing once handle is
 * set. FreeDescriptorAndBlocks clears handle, so the next transform rebuilds everything from the
 * current Length and Domain.
 */
namespace Extreme.Mathematics.SignalProcessing {
    // The transforms: data is copied through aligned blocks, X or cX on the signal side, cY on the coefficient side.
    public sealed unsafe partial class ParallelX86Fft {
        public override void ForwardTransform(double[] x, DoubleComplex[] y) {
            Commit();
            fixed (double* px = x) {
                // Copy sizes come from Length, not from the arrays, so x must hold at least Length
                // values and y at least Length/2 + 1. For example, Length 8 gives 5 coefficients.
                Module1.memcpy(X, px, (uint)(Length * sizeof(double)));
            }
            Module1.DftiComputeForward(handle, X, cY);
            fixed (DoubleComplex* py = y) {
                Module1.memcpy(py, cY, (uint)((Length / 2 + 1) * sizeof(DoubleComplex)));
            }
        }

        public override void BackwardTransform(DoubleComplex[] y, double[] x) {
            Commit();
            fixed (DoubleComplex* py = y) {
                Module1.memcpy(cY, py, (uint)((Length / 2 + 1) * sizeof(DoubleComplex)));
            }
            Module1.DftiComputeBackward(handle, cY, X);
            // DFTI's backward transform is unscaled, so dividing by Length here makes it the
            // inverse of ForwardTransform.
            double scale = 1.0 / Length;
            for (int i = 0; i < Length; i++) {
                x[i] = X[i] * scale;
            }
        }

        public override void ForwardTransform(DoubleComplex[] x, DoubleComplex[] y) {
            Commit();
            fixed (DoubleComplex* px = x) {
                Module1.memcpy(cX, px, (uint)(Length * sizeof(DoubleComplex)));
            }
            Module1.DftiComputeForward(handle, cX, cY);
            fixed (DoubleComplex* py = y) {
                Module1.memcpy(py, cY, (uint)(Length * sizeof(DoubleComplex)));
            }
        }

        public override void BackwardTransform(DoubleComplex[] y, DoubleComplex[] x) {
            Commit();
            fixed (DoubleComplex* py = y) {
                Module1.memcpy(cY, py, (uint)(Length * sizeof(DoubleComplex)));
            }
            Module1.DftiComputeBackward(handle, cY, cX);
            double scale = 1.0 / Length;
            for (int i = 0; i < Length; i++) {
                x[i] = new DoubleComplex(cX[i].Re * scale, cX[i].Im * scale);
            }
        }

        // On first use: creates, sets and commits the descriptor and allocates the blocks.
        private void Commit() {
            if (handle != null) {
                return;
            }
            bool real = Domain == FftDomain.Real;
            DFTI_DESCRIPTOR* descriptor;
            // One dimension; the precision is double, and the domain follows Domain as it stands
            // at the first transform.
            Module1.DftiCreateDescriptor(&descriptor, Module1.DFTI_DOUBLE, real ? Module1.DFTI_REAL : Module1.DFTI_COMPLEX, 1, Length);
            handle = descriptor;
            Module1.DftiSetValue(handle, Module1.DFTI_PLACEMENT, Module1.DFTI_NOT_INPLACE);
            void* block;
            if (real) {
                Module1.DftiSetValue(handle, Module1.DFTI_CONJUGATE_EVEN_STORAGE, Module1.DFTI_COMPLEX_COMPLEX);
                // A real signal needs only X and a complex one only cX; the other pointer is left
                // as it was.
                X = Module1.AllocateDoubleAligned(Length, &block);
            } else {
                cX = Module1.AllocateComplexAligned(Length, &block);
            }
            Xblock = block;
            // With conjugate-even storage in complex form, a real transform of length n keeps n/2
            // + 1 coefficients.
            cY = Module1.AllocateComplexAligned(real ? Length / 2 + 1 : Length, &block);
            Yblock = block;
            inStride = 1;
            outStride = 1;
            if (useStrides) {
                // The first stride entry is the offset of element zero. Input and output strides
                // are both 1, so no swap between directions is needed, unlike in the 2D class.
                nint* inStrides = stackalloc nint[] { 0, inStride };
                nint* outStrides = stackalloc nint[] { 0, outStride };
                Module1.DftiSetValue(handle, Module1.DFTI_INPUT_STRIDES, inStrides);
                Module1.DftiSetValue(handle, Module1.DFTI_OUTPUT_STRIDES, outStrides);
            }
            Module1.DftiCommitDescriptor(handle);
        }

        // Frees the descriptor and the blocks; safe to call again.
        private void FreeDescriptorAndBlocks() {
            if (handle != null) {
                DFTI_DESCRIPTOR* descriptor = handle;
                // handle is cleared before the native free, which is given the address of a local
                // copy.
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
