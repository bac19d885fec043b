/*
 * Two-dimensional counterpart of the one-dimensional FFT: a DFTI descriptor with row and column
 * strides for input and output, raw blocks and typed buffers. Its disposal frees the native
 * resources through FreeDescriptorAndBlocks and always ends with the base Dispose, even when
 * freeing fails.
 */
using System;
using System.Runtime.InteropServices;

namespace Extreme.Mathematics.SignalProcessing {
    public sealed unsafe partial class ParallelX86Fft2D : Fft2D, IDisposable {
        private bool disposed;
        private DFTI_DESCRIPTOR* handle;
        private int inRowStride;
        private int outRowStride;
        private int inColumnStride;
        private int outColumnStride;
        private bool useStrides;
        private void* Xblock;
        private void* Yblock;
        private double* X;
        private DoubleComplex* cX;
        private DoubleComplex* cY;

        /// <summary>
        /// If any assignment throws, constructed stays false and base.Dispose(true) runs before the
        /// exception propagates.
        /// </summary>
        internal ParallelX86Fft2D(FftDomain domain, int length1, int length2) : base(domain, length1, length2) {
            bool constructed = false;
            try {
                handle = null;
                useStrides = true;
                Xblock = null;
                Yblock = null;
                constructed = true;
            } finally {
                if (!constructed) {
                    base.Dispose(true);
                }
            }
        }

        private void DisposeCore() {
            // Guarded by disposed, so repeated Dispose(true) calls free the descriptor and blocks
            // only once.
            if (!disposed) {
                FreeDescriptorAndBlocks();
                disposed = true;
            }
        }

        /// <summary>
        /// The disposing-false branch skips the disposed flag and calls FreeDescriptorAndBlocks
        /// directly; both branches reach the base Dispose in finally.
        /// </summary>
        protected sealed override void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) {
            if (disposing) {
                try {
                    DisposeCore();
                } finally {
                    base.Dispose(true);
                }
            } else {
                try {
                    FreeDescriptorAndBlocks();
                } finally {
                    base.Dispose(false);
                }
            }
        }
    }
}
