namespace Extreme.Mathematics.Curves
{
	/// <summary>A curve y = f(x) whose parameters are fitted by nonlinear least squares.</summary>
	public abstract class NonlinearCurve
	{
		private readonly Vector values;

		protected NonlinearCurve(int parameterCount)
		{
			values = Vector.Create(parameterCount);
		}

		public Vector Parameters
		{
			get { return values; }
		}

		public abstract double ValueAt(double x);

		public abstract double SlopeAt(double x);

		/// <summary>Writes the derivative of the value at x with respect to each parameter.</summary>
		public abstract void FillPartialDerivatives(double x, GeneralVector derivatives);

		public NonlinearCurveFitter GetCurveFitter()
		{
			return new NonlinearCurveFitter(this);
		}

		/// <summary>Sets start values from the data when no initial guess is given; by default keeps the parameters.</summary>
		internal virtual void SetStartValues(double[] x, double[] y)
		{
		}
	}

	/// <summary>Fits a curve; holds the curve it fits.</summary>
	public class NonlinearCurveFitter
	{
		internal NonlinearCurveFitter(NonlinearCurve curve)
		{
			Curve = curve;
		}

		public NonlinearCurve Curve { get; }
	}
}
