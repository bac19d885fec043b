namespace Extreme.Mathematics
{
	// A complex number: real part, then imaginary part.
	public struct DoubleComplex
	{
		public double Re;
		public double Im;

		public DoubleComplex(double re, double im)
		{
			Re = re;
			Im = im;
		}
	}
}
