/*
 * One-dimensional FFT backed by a native DFTI descriptor, holding stride settings, raw block
 * pointers and typed buffer pointers. Both dispose paths free these native resources through
 * FreeDescriptorAndBlocks and always finish with the base Dispose.
 */
using System;
using System.Runtime.InteropServices;

namespace Extreme.Mathematics.SignalProcessing {
    public sealed unsafe partial class ParallelX86Fft : Fft, IDisposable {
        private bool disposed;
        private DFTI_DESCRIPTOR* handle;
        private int inStride;
        private int outStride;
        private bool useStrides;
        private void* Xblock;
        private void* Yblock;
        private double* X;
        private DoubleComplex* cX;
        private DoubleComplex* cY;

        /// <summary>
        /// If a field assignment throws, constructed stays false and the base object is disposed
        /// before the exception leaves.
        /// </summary>
        internal ParallelX86Fft(FftDomain domain, int length) : base(domain, length) {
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
            // The disposed flag limits FreeDescriptorAndBlocks to one run on this path.
            if (!disposed) {
                FreeDescriptorAndBlocks();
                disposed = true;
            }
        }

        /// <summary>
        /// The finally blocks run base.Dispose even if freeing throws. The disposing-false path
        /// calls FreeDescriptorAndBlocks directly, without the disposed check.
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
