using System;

namespace Extreme.Mathematics.SignalProcessing
{
	// A two-dimensional FFT of Length1 rows by Length2 columns. Forward is unscaled, backward is scaled by 1/(Length1*Length2).
	public abstract class Fft2D : IDisposable
	{
		protected Fft2D(FftDomain domain, int length1, int length2)
		{
			Domain = domain;
			Length1 = length1;
			Length2 = length2;
		}

		~Fft2D()
		{
			Dispose(false);
		}

		public FftDomain Domain { get; }
		public int Length1 { get; }
		public int Length2 { get; }

		// Real domain: Length1 x Length2 values to Length1 x (Length2/2+1) non-redundant coefficients, and back.
		public abstract void ForwardTransform(double[,] x, DoubleComplex[,] y);
		public abstract void BackwardTransform(DoubleComplex[,] y, double[,] x);

		// Complex domain: Length1 x Length2 values to as many coefficients, and back.
		public abstract void ForwardTransform(DoubleComplex[,] x, DoubleComplex[,] y);
		public abstract void BackwardTransform(DoubleComplex[,] y, DoubleComplex[,] x);

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		protected virtual void Dispose(bool disposing)
		{
		}
	}
}
