/*
 * Tests each of the provider's four transforms against Dft, a direct sum over all input points,
 * then checks that the backward transform returns the input to within Tolerance. Real inputs are
 * copied into complex grids so one reference serves every case, and 1D cases use a single-row
 * grid. Each test disposes its transform twice, so a second Dispose must not throw.
 */
using System;
using Extreme.Mathematics;
using Extreme.Mathematics.SignalProcessing;
using Xunit;

namespace Extreme.Tests {
    public class FftTests {
        /// <summary>
        /// One provider shared by all tests; each test creates and disposes its own transform.
        /// </summary>
        private static readonly FftProvider Provider = new ParallelX86FftProvider();
        /// <summary>
        /// Absolute tolerance for each real and imaginary part compared.
        /// </summary>
        private const double Tolerance = 1e-10;

        // Direct DFT: y[k1,k2] = sum x[j1,j2] exp(-2 pi i (j1 k1 / n1 + j2 k2 / n2)).
        private static DoubleComplex[,] Dft(DoubleComplex[,] x) {
            int n1 = x.GetLength(0), n2 = x.GetLength(1);
            var y = new DoubleComplex[n1, n2];
            for (int k1 = 0; k1 < n1; k1++) {
                for (int k2 = 0; k2 < n2; k2++) {
                    double re = 0, im = 0;
                    for (int j1 = 0; j1 < n1; j1++) {
                        for (int j2 = 0; j2 < n2; j2++) {
                            // Angle of the twiddle factor; the cast keeps j1*k1/n1 from being
                            // integer division, which would truncate for example 1*2/3 to 0.
                            double a = -2 * Math.PI * ((double)j1 * k1 / n1 + (double)j2 * k2 / n2);
                            // Real and imaginary parts of x times (cos a + i sin a).
                            re += x[j1, j2].Re * Math.Cos(a) - x[j1, j2].Im * Math.Sin(a);
                            im += x[j1, j2].Re * Math.Sin(a) + x[j1, j2].Im * Math.Cos(a);
                        }
                    }
                    y[k1, k2] = new DoubleComplex(re, im);
                }
            }
            return y;
        }

        /// <summary>
        /// Deterministic test input; the 0.1*i term adds a trend on top of the sine.
        /// </summary>
        private static double Value(int i) {
            return Math.Sin(1.7 * i + 0.3) + 0.1 * i;
        }

        private static void Near(DoubleComplex expected, DoubleComplex actual) {
            Assert.Equal(expected.Re, actual.Re, Tolerance);
            Assert.Equal(expected.Im, actual.Im, Tolerance);
        }

        [Fact]
        public void RealFft1D() {
            const int n = 6;
            var x = new double[n];
            // A 1-by-n grid makes the j1*k1/n1 term zero, so Dft reduces to the one-dimensional
            // transform.
            var xc = new DoubleComplex[1, n];
            for (int i = 0; i < n; i++) {
                x[i] = Value(i);
                xc[0, i] = new DoubleComplex(x[i], 0);
            }
            var expected = Dft(xc);
            Fft fft = Provider.Create1DRealFft(n);
            // A real transform of length 6 yields 6/2+1 = 4 coefficients; the others mirror these
            // as conjugates.
            var y = new DoubleComplex[n / 2 + 1];
            fft.ForwardTransform(x, y);
            for (int k = 0; k <= n / 2; k++) {
                Near(expected[0, k], y[k]);
            }
            var back = new double[n];
            // Backward is scaled by 1/n, so the round trip gives x back without a manual division.
            fft.BackwardTransform(y, back);
            for (int i = 0; i < n; i++) {
                Assert.Equal(x[i], back[i], Tolerance);
            }
            // The second call checks that repeated disposal is accepted.
            fft.Dispose();
            fft.Dispose();
        }

        [Fact]
        public void ComplexFft1D() {
            const int n = 6;
            var x = new DoubleComplex[n];
            var xc = new DoubleComplex[1, n];
            for (int i = 0; i < n; i++) {
                // Imaginary parts come from Value(i + n), so they differ from the real parts.
                x[i] = xc[0, i] = new DoubleComplex(Value(i), Value(i + n));
            }
            var expected = Dft(xc);
            Fft fft = Provider.Create1DComplexFft(n);
            var y = new DoubleComplex[n];
            fft.ForwardTransform(x, y);
            for (int k = 0; k < n; k++) {
                Near(expected[0, k], y[k]);
            }
            var back = new DoubleComplex[n];
            fft.BackwardTransform(y, back);
            for (int i = 0; i < n; i++) {
                Near(x[i], back[i]);
            }
            fft.Dispose();
            fft.Dispose();
        }

        [Fact]
        public void RealFft2D() {
            // Odd lengths: n2 = 5 gives 5/2+1 = 3 stored columns, exercising integer division in
            // the half spectrum.
            const int n1 = 3, n2 = 5;
            var x = new double[n1, n2];
            var xc = new DoubleComplex[n1, n2];
            for (int i = 0; i < n1; i++) {
                for (int j = 0; j < n2; j++) {
                    x[i, j] = Value(i * n2 + j);
                    xc[i, j] = new DoubleComplex(x[i, j], 0);
                }
            }
            var expected = Dft(xc);
            Fft2D fft = Provider.Create2DRealFft(n1, n2);
            var y = new DoubleComplex[n1, n2 / 2 + 1];
            fft.ForwardTransform(x, y);
            for (int k1 = 0; k1 < n1; k1++) {
                for (int k2 = 0; k2 <= n2 / 2; k2++) {
                    Near(expected[k1, k2], y[k1, k2]);
                }
            }
            var back = new double[n1, n2];
            fft.BackwardTransform(y, back);
            for (int i = 0; i < n1; i++) {
                for (int j = 0; j < n2; j++) {
                    Assert.Equal(x[i, j], back[i, j], Tolerance);
                }
            }
            fft.Dispose();
            fft.Dispose();
        }

        [Fact]
        public void ComplexFft2D() {
            const int n1 = 3, n2 = 5;
            var x = new DoubleComplex[n1, n2];
            for (int i = 0; i < n1; i++) {
                for (int j = 0; j < n2; j++) {
                    // The +20 offset keeps imaginary parts distinct from the 15 real samples.
                    x[i, j] = new DoubleComplex(Value(i * n2 + j), Value(i * n2 + j + 20));
                }
            }
            var expected = Dft(x);
            Fft2D fft = Provider.Create2DComplexFft(n1, n2);
            var y = new DoubleComplex[n1, n2];
            fft.ForwardTransform(x, y);
            for (int k1 = 0; k1 < n1; k1++) {
                for (int k2 = 0; k2 < n2; k2++) {
                    Near(expected[k1, k2], y[k1, k2]);
                }
            }
            var back = new DoubleComplex[n1, n2];
            fft.BackwardTransform(y, back);
            for (int i = 0; i < n1; i++) {
                for (int j = 0; j < n2; j++) {
                    Near(x[i, j], back[i, j]);
                }
            }
            fft.Dispose();
            fft.Dispose();
        }
    }
}
