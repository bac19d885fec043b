/*
 * Fits Curve through the Levenberg-Marquardt optimizer, which leaves the fitted parameters in the
 * curve and returns its Jacobian; Compute then evaluates the fitted values and hands both to the
 * shared statistics step. Curve must be set before Compute.
 */
using Extreme.Mathematics;
using Extreme.Mathematics.Curves;
using Extreme.Mathematics.Optimization;

namespace Extreme.Statistics
{
	/// <summary>Least-squares fit of a nonlinear curve; after Compute the curve holds the fitted parameters.</summary>
	public class NonlinearRegressionModel : UnivariateModel
	{
		public NonlinearRegressionModel(Vector dependent, Vector independent) : base(dependent, independent)
		{
		}

		public NonlinearCurve Curve { get; set; }

		public LevenbergMarquardtOptimizer Optimizer { get; } = new LevenbergMarquardtOptimizer();

		public override void Compute()
		{
			double[,] j = Optimizer.Fit(Curve, X, Y);
			var fitted = new double[X.Length];
			for (int i = 0; i < X.Length; i++)
				fitted[i] = Curve.ValueAt(X[i]);
			SetResults(Curve.Parameters.ToArray(), fitted, j);
		}
	}
}
