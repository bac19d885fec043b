using Extreme.Mathematics;

namespace Extreme.Statistics
{
	/// <summary>Least-squares fit of y to a polynomial in x; Parameters[i] is the coefficient of x^i.</summary>
	public abstract class LinearRegressionModel : UnivariateModel
	{
		private readonly int degree;

		protected LinearRegressionModel(Vector dependent, Vector independent, int degree) : base(dependent, independent)
		{
			this.degree = degree;
		}

		public override void Compute()
		{
			int n = Y.Length, p = degree + 1;
			var a = new double[n, p];
			for (int i = 0; i < n; i++)
			{
				double power = 1.0;
				for (int k = 0; k < p; k++)
				{
					a[i, k] = power;
					power *= X[i];
				}
			}
			double[] b = LeastSquares.Solve(a, Y, out _);
			var fitted = new double[n];
			for (int i = 0; i < n; i++)
				for (int k = 0; k < p; k++)
					fitted[i] += a[i, k] * b[k];
			SetResults(b, fitted, a);
		}
	}

	/// <summary>y = a*x + b; Parameters[0] is the intercept b, Parameters[1] the slope a.</summary>
	public class SimpleRegressionModel : LinearRegressionModel
	{
		public SimpleRegressionModel(Vector dependent, Vector independent) : base(dependent, independent, 1)
		{
		}
	}

	/// <summary>y = sum of Parameters[i]*x^i, i up to degree.</summary>
	public class PolynomialRegressionModel : LinearRegressionModel
	{
		public PolynomialRegressionModel(Vector dependent, Vector independent, int degree) : base(dependent, independent, degree)
		{
		}
	}
}
