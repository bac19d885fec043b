/*
 * Factory for one- and two-dimensional FFTs of fixed lengths, real or complex; the returned
 * objects are disposable.
 */
namespace Extreme.Mathematics.SignalProcessing
{
	public abstract class FftProvider
	{
		public abstract Fft Create1DRealFft(int length);
		public abstract Fft Create1DComplexFft(int length);
		public abstract Fft2D Create2DRealFft(int length1, int length2);
		public abstract Fft2D Create2DComplexFft(int length1, int length2);
	}
}
