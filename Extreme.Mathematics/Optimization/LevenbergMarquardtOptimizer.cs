using System;
using Extreme.Mathematics.Curves;

namespace Extreme.Mathematics.Optimization
{
	/// <summary>Which step tolerance ends the iteration.</summary>
	public enum ConvergenceCriterion
	{
		WithinAbsoluteTolerance,
		WithinRelativeTolerance,
		WithinAnyTolerance
	}

	/// <summary>Levenberg-Marquardt least-squares fit of a curve's parameters, within optional bounds.</summary>
	public class LevenbergMarquardtOptimizer
	{
		/// <summary>Largest step (max norm) that counts as converged.</summary>
		public double AbsoluteTolerance { get; set; } = 1e-10;

		/// <summary>Largest step, relative to the largest parameter, that counts as converged.</summary>
		public double RelativeTolerance { get; set; } = 1e-8;

		public ConvergenceCriterion ConvergenceCriterion { get; set; } = ConvergenceCriterion.WithinAnyTolerance;

		public int MinIterations { get; set; } = 1;

		public int MaxIterations { get; set; } = 200;

		/// <summary>Limit on evaluations of the residuals and of the Jacobian, each counting one.</summary>
		public int MaxEvaluations { get; set; } = 1000;

		/// <summary>Lower bounds per parameter, or null for none.</summary>
		public Vector LowerBounds { get; set; }

		public Vector UpperBounds { get; set; }

		/// <summary>Start values; when null the fit starts from the curve's parameters.</summary>
		public Vector InitialGuess { get; set; }

		public AlgorithmStatus Status { get; private set; }

		/// <summary>Fits the curve's parameters to (x, y), leaves them in the curve, and returns the Jacobian there.</summary>
		internal double[,] Fit(NonlinearCurve curve, double[] x, double[] y)
		{
			int n = x.Length, p = curve.Parameters.Data.Length;
			double[] par = curve.Parameters.Data;
			if (InitialGuess != null)
				Array.Copy(InitialGuess.Data, par, p);
			else
				curve.SetStartValues(x, y);
			for (int j = 0; j < p; j++)
				par[j] = Clamp(j, par[j]);

			var r = new double[n];
			double rss = Residuals(curve, x, y, r);
			double[,] jac = Jacobian(curve, x, p);
			int iterations = 0, evaluations = 2;
			double lambda = 1e-3;
			var old = new double[p];
			var step = new double[p];
			Status = AlgorithmStatus.NoResult;
			while (true)
			{
				if (iterations >= MaxIterations)
				{
					Status = AlgorithmStatus.IterationLimitExceeded;
					break;
				}
				if (evaluations >= MaxEvaluations)
				{
					Status = AlgorithmStatus.EvaluationLimitExceeded;
					break;
				}
				iterations++;

				// Solve, then again with the parameters that the step pushes past a bound held fixed.
				var held = new bool[p];
				Step(jac, r, lambda, held, step);
				bool again = false;
				for (int j = 0; j < p; j++)
				{
					if (Clamp(j, par[j] + step[j]) == par[j] && step[j] != 0.0)
						held[j] = again = true;
				}
				if (again)
					Step(jac, r, lambda, held, step);

				double stepNorm = 0.0, parNorm = 0.0;
				for (int j = 0; j < p; j++)
				{
					old[j] = par[j];
					par[j] = Clamp(j, par[j] + step[j]);
					stepNorm = Math.Max(stepNorm, Math.Abs(par[j] - old[j]));
					parNorm = Math.Max(parNorm, Math.Abs(old[j]));
				}
				bool converged = iterations >= MinIterations && IsSmall(stepNorm, parNorm);

				var trial = new double[n];
				double trialRss = Residuals(curve, x, y, trial);
				evaluations++;
				if (trialRss < rss)
				{
					rss = trialRss;
					r = trial;
					jac = Jacobian(curve, x, p);
					evaluations++;
					lambda *= 0.1;
				}
				else
				{
					Array.Copy(old, par, p);
					lambda *= 10.0;
				}
				if (converged)
				{
					Status = AlgorithmStatus.Converged;
					break;
				}
			}
			return jac;
		}

		private bool IsSmall(double stepNorm, double parNorm)
		{
			bool absolute = stepNorm <= AbsoluteTolerance;
			bool relative = stepNorm <= RelativeTolerance * parNorm;
			switch (ConvergenceCriterion)
			{
				case ConvergenceCriterion.WithinAbsoluteTolerance:
					return absolute;
				case ConvergenceCriterion.WithinRelativeTolerance:
					return relative;
				default:
					return absolute || relative;
			}
		}

		private double Clamp(int j, double value)
		{
			if (LowerBounds != null && value < LowerBounds[j])
				value = LowerBounds[j];
			if (UpperBounds != null && value > UpperBounds[j])
				value = UpperBounds[j];
			return value;
		}

		private static double Residuals(NonlinearCurve curve, double[] x, double[] y, double[] r)
		{
			double rss = 0.0;
			for (int i = 0; i < x.Length; i++)
			{
				r[i] = y[i] - curve.ValueAt(x[i]);
				rss += r[i] * r[i];
			}
			return rss;
		}

		private static double[,] Jacobian(NonlinearCurve curve, double[] x, int p)
		{
			var jac = new double[x.Length, p];
			var g = (GeneralVector)Vector.Create(p);
			for (int i = 0; i < x.Length; i++)
			{
				curve.FillPartialDerivatives(x[i], g);
				for (int j = 0; j < p; j++)
					jac[i, j] = g[j];
			}
			return jac;
		}

		// Minimizes |J d - r|^2 + lambda |D d|^2 over the parameters not held, D the column norms of J.
		private static void Step(double[,] jac, double[] r, double lambda, bool[] held, double[] step)
		{
			int n = r.Length, p = step.Length, free = 0;
			var cols = new int[p];
			for (int j = 0; j < p; j++)
				if (!held[j])
					cols[free++] = j;
			var a = new double[n + free, free];
			var b = new double[n + free];
			Array.Copy(r, b, n);
			for (int k = 0; k < free; k++)
			{
				double norm = 0.0;
				for (int i = 0; i < n; i++)
				{
					a[i, k] = jac[i, cols[k]];
					norm += a[i, k] * a[i, k];
				}
				a[n + k, k] = Math.Sqrt(lambda * (norm > 0.0 ? norm : 1.0));
			}
			Array.Clear(step, 0, p);
			if (free == 0)
				return;
			double[] d = LeastSquares.Solve(a, b, out _);
			for (int k = 0; k < free; k++)
				step[cols[k]] = d[k];
		}
	}
}
