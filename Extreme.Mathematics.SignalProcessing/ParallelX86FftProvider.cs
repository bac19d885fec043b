/*
 * Factory that hands out the native-backed FFT types: each method builds a new 1D or 2D transform
 * with the Real or Complex domain and passes the lengths through unchanged, with no checks here.
 */
namespace Extreme.Mathematics.SignalProcessing {
    public sealed class ParallelX86FftProvider : FftProvider {
        /// <summary>
        /// Every call returns a new instance, which the caller must dispose to release its native
        /// resources.
        /// </summary>
        public sealed override Fft Create1DRealFft(int length) {
            return new ParallelX86Fft(FftDomain.Real, length);
        }

        public sealed override Fft Create1DComplexFft(int length) {
            return new ParallelX86Fft(FftDomain.Complex, length);
        }

        /// <summary>
        /// length1 and length2 go to the 2D base constructor in the same order.
        /// </summary>
        public sealed override Fft2D Create2DRealFft(int length1, int length2) {
            return new ParallelX86Fft2D(FftDomain.Real, length1, length2);
        }

        public sealed override Fft2D Create2DComplexFft(int length1, int length2) {
            return new ParallelX86Fft2D(FftDomain.Complex, length1, length2);
        }

        public ParallelX86FftProvider() {
        }
    }
}
