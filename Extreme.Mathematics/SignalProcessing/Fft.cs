using System;

namespace Extreme.Mathematics.SignalProcessing
{
	// A one-dimensional FFT of a fixed length. Forward is unscaled, backward is scaled by 1/Length.
	public abstract class Fft : IDisposable
	{
		protected Fft(FftDomain domain, int length)
		{
			Domain = domain;
			Length = length;
		}

		~Fft()
		{
			Dispose(false);
		}

		public FftDomain Domain { get; }
		public int Length { get; }

		// Real domain: Length values to their Length/2+1 non-redundant coefficients, and back.
		public abstract void ForwardTransform(double[] x, DoubleComplex[] y);
		public abstract void BackwardTransform(DoubleComplex[] y, double[] x);

		// Complex domain: Length values to Length coefficients, and back.
		public abstract void ForwardTransform(DoubleComplex[] x, DoubleComplex[] y);
		public abstract void BackwardTransform(DoubleComplex[] y, DoubleComplex[] x);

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
