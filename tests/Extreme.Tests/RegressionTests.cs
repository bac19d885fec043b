/*
 * Tests the linear, polynomial and nonlinear models on exact and noisy data, then the optimizer's
 * bounds, start value and iteration limit. Helpers build integer x values and y values from a
 * formula; nonlinear cases use an exponential curve or a four-parameter logistic, and results are
 * read back from the model, curve and optimizer after Compute.
 */
using System;
using System.Linq;
using Extreme.Mathematics;
using Extreme.Mathematics.Curves.Nonlinear;
using Extreme.Statistics;
using Xunit;

namespace Extreme.Tests
{
	public class RegressionTests
	{
		/// <summary>
		/// Inclusive range: Xs(0, 5) gives the six values 0 to 5.
		/// </summary>
		static Vector Xs(int from, int to)
		{
			return Vector.Create(Enumerable.Range(from, to - from + 1).Select(i => (double)i).ToArray());
		}

		static Vector Ys(Vector x, Func<double, double> f)
		{
			return Vector.Create(x.ToArray().Select(f).ToArray());
		}

		// Equal to within a relative 1e-9.
		static void Near(double expected, double actual)
		{
			// The tolerance scales with expected, so an expected value of 0 demands an exact
			// match.
			Assert.Equal(expected, actual, Math.Abs(expected) * 1e-9);
		}

		static NonlinearRegressionModel Exponential(Vector x)
		{
			// The data lie exactly on 3*exp(0.5*t), so the fit can reach 3 and 0.5 with zero
			// residuals.
			return new NonlinearRegressionModel(Ys(x, t => 3.0 * Math.Exp(0.5 * t)), x) { Curve = new ExponentialCurve() };
		}

		static NonlinearRegressionModel Logistic()
		{
			// a = 1, d = 10, c = 5, b = 2
			Vector x = Xs(1, 12);
			// y = d + (a - d)/(1 + (t/c)^b) with the values named above.
			return new NonlinearRegressionModel(Ys(x, t => 10.0 + (1.0 - 10.0) / (1.0 + Math.Pow(t / 5.0, 2.0))), x) { Curve = new FourParameterLogisticCurve() };
		}

		[Fact]
		public void SimpleRegressionFitsALine()
		{
			Vector x = Xs(0, 5);
			var model = new SimpleRegressionModel(Ys(x, t => 2.0 * t + 1.0), x);
			model.Compute();
			// The data are exact, so 12 decimal places are demanded.
			Assert.Equal(1.0, model.Parameters[0].Value, 12);
			Assert.Equal(2.0, model.Parameters[1].Value, 12);
			Assert.Equal(1.0, model.RSquared, 12);
		}

		[Fact]
		public void PolynomialRegressionFitsAQuadratic()
		{
			Vector x = Xs(-3, 4);
			var model = new PolynomialRegressionModel(Ys(x, t => 1.0 - 2.0 * t + 0.5 * t * t), x, 2);
			model.Compute();
			// Rounding to 10 places lets a whole-vector comparison ignore last-digit noise.
			Assert.Equal(new[] { 1.0, -2.0, 0.5 }, model.Parameters.Select(p => Math.Round(p.Value, 10)));
			Assert.Equal(1.0, model.RSquared, 12);
		}

		[Fact]
		public void NonlinearRegressionFitsAnExponential()
		{
			var model = Exponential(Xs(0, 5));
			model.Compute();
			Assert.Equal(AlgorithmStatus.Converged, model.Optimizer.Status);
			Assert.Equal(3.0, model.Parameters[0].Value, 8);
			Assert.Equal(0.5, model.Parameters[1].Value, 8);
			Assert.Equal(0.5, model.Curve.Parameters[1], 8);
		}

		[Fact]
		public void NonlinearRegressionFitsAFourParameterLogistic()
		{
			var model = Logistic();
			model.Compute();
			Assert.Equal(-1, (int)model.Optimizer.Status);
			Assert.Equal(new[] { 1.0, 10.0, 5.0, 2.0 }, model.Curve.Parameters.ToArray().Select(v => Math.Round(v, 6)));
		}

		[Fact]
		public void StatisticsOfANoisyLineMatchIndependentValues()
		{
			// Reference values from scipy.stats (linregress, f.sf, t.sf, norm.logpdf).
			Vector x = Xs(1, 8);
			// Noisy points near y = 2x + 1 leave nonzero residuals; 8 points and 2 parameters give
			// 6 degrees of freedom.
			var model = new SimpleRegressionModel(Vector.Create(new[] { 3.1, 4.9, 7.2, 8.8, 11.3, 12.7, 15.2, 16.9 }), x);
			model.Compute();
			Near(1.0607142857142868, model.Parameters[0].Value);
			Near(1.9892857142857139, model.Parameters[1].Value);
			Near(0.18104829851329143, model.Parameters[0].StandardError);
			Near(0.0358529055866086, model.Parameters[1].StandardError);
			Near(5.858736560489773, model.Parameters[0].Statistic);
			Near(55.48464431928025, model.Parameters[1].Statistic);
			Near(0.0010925698275382665, model.Parameters[0].PValue);
			Near(2.3016917966233734e-09, model.Parameters[1].PValue);
			Near(0.32392857142857184, model.ResidualSumOfSquares);
			Near(0.9980548189340965, model.RSquared);
			Near(0.9977306220897793, model.AdjustedRSquared);
			Near(0.23235338439130881, model.StandardError);
			Near(3078.54575523704, model.FStatistic);
			Near(2.301691796623368e-09, model.PValue);
			Near(1.4751868852745922, model.GetLogLikelihood());
			Near(1.0496262294508156, model.GetAkaikeInformationCriterion());
			Near(1.2085093128104871, model.GetBayesianInformationCriterion());
			Near(0.023206330525973415, model.CoefficientOfVariation);
			Near(-0.2964285714285708, model.Residuals.GetValue(5));
		}

		[Fact]
		public void BoundsHoldAParameter()
		{
			var model = Exponential(Xs(0, 5));
			// As the form does: create the bound vectors, then fill them through the optimizer.
			model.Optimizer.LowerBounds = Vector.Create(2);
			model.Optimizer.UpperBounds = Vector.Create(2);
			model.Optimizer.LowerBounds[0] = double.MinValue;
			model.Optimizer.UpperBounds[0] = double.MaxValue;
			model.Optimizer.LowerBounds[1] = double.MinValue;
			// The cap 0.4 is below the true rate 0.5, so the rate ends at the bound and the
			// amplitude rises above 3 to compensate.
			model.Optimizer.UpperBounds[1] = 0.4;
			model.Compute();
			// Exact equality holds because clamping assigns the bound value itself.
			Assert.Equal(0.4, model.Curve.Parameters[1]);
			Assert.True(model.Curve.Parameters[0] > 3.0);
			Assert.Equal(AlgorithmStatus.Converged, model.Optimizer.Status);
		}

		[Fact]
		public void AnInitialGuessIsTheStart()
		{
			var model = Logistic();
			model.Optimizer.MaxIterations = 1;
			// Starting at the exact solution, the first step is near zero, so the fit converges
			// within the single allowed iteration.
			model.Optimizer.InitialGuess = Vector.Create(new[] { 1.0, 10.0, 5.0, 2.0 });
			model.Compute();
			Assert.Equal(AlgorithmStatus.Converged, model.Optimizer.Status);
			Assert.Equal(5.0, model.Curve.Parameters[2], 10);
		}

		[Fact]
		public void TooFewIterationsDoNotConverge()
		{
			var model = Logistic();
			// From the curve's own start values, two iterations are not enough to meet the
			// tolerances.
			model.Optimizer.MaxIterations = 2;
			model.Compute();
			Assert.NotEqual(AlgorithmStatus.Converged, model.Optimizer.Status);
		}
	}
}
