using System;
using Extreme.Mathematics;

namespace Extreme.Statistics
{
	/// <summary>A fitted parameter with its statistics.</summary>
	public class Parameter
	{
		public double Value { get; internal set; }

		public double StandardError { get; internal set; }

		/// <summary>Value / StandardError.</summary>
		public double Statistic { get; internal set; }

		/// <summary>Two-sided tail of Statistic in Student's t with n - p degrees of freedom.</summary>
		public double PValue { get; internal set; }
	}

	/// <summary>A model of one dependent variable on one independent variable, fitted by least squares.</summary>
	public abstract class UnivariateModel
	{
		internal readonly double[] Y, X;

		protected UnivariateModel(Vector dependent, Vector independent)
		{
			Y = dependent.ToArray();
			X = independent.ToArray();
		}

		public abstract void Compute();

		public Parameter[] Parameters { get; private set; }

		public Vector Residuals { get; private set; }

		public double ResidualSumOfSquares { get; private set; }

		public double RSquared { get; private set; }

		public double AdjustedRSquared { get; private set; }

		public double StandardError { get; private set; }

		public double FStatistic { get; private set; }

		/// <summary>Upper tail of FStatistic in F(p - 1, n - p).</summary>
		public double PValue { get; private set; }

		/// <summary>StandardError / mean of y.</summary>
		public double CoefficientOfVariation
		{
			get { return StandardError / MeanY(); }
		}

		/// <summary>Log-likelihood of normal errors with variance RSS/n.</summary>
		public double GetLogLikelihood()
		{
			int n = Y.Length;
			return -0.5 * n * (Math.Log(2.0 * Math.PI) + Math.Log(ResidualSumOfSquares / n) + 1.0);
		}

		public double GetAkaikeInformationCriterion()
		{
			return 2.0 * Parameters.Length - 2.0 * GetLogLikelihood();
		}

		public double GetBayesianInformationCriterion()
		{
			return Parameters.Length * Math.Log(Y.Length) - 2.0 * GetLogLikelihood();
		}

		internal double MeanY()
		{
			double sum = 0.0;
			foreach (double v in Y)
				sum += v;
			return sum / Y.Length;
		}

		/// <summary>Sets every statistic from the parameter values, the fitted values and the Jacobian (design matrix) j.</summary>
		internal void SetResults(double[] values, double[] fitted, double[,] j)
		{
			int n = Y.Length, p = values.Length;
			double mean = MeanY(), rss = 0.0, tss = 0.0;
			var r = new double[n];
			for (int i = 0; i < n; i++)
			{
				r[i] = Y[i] - fitted[i];
				rss += r[i] * r[i];
				tss += (Y[i] - mean) * (Y[i] - mean);
			}
			Residuals = Vector.Create(r);
			ResidualSumOfSquares = rss;
			RSquared = 1.0 - rss / tss;
			AdjustedRSquared = 1.0 - (1.0 - RSquared) * (n - 1) / (n - p);
			StandardError = Math.Sqrt(rss / (n - p));
			FStatistic = ((tss - rss) / (p - 1)) / (rss / (n - p));
			PValue = Tails.FUpper(FStatistic, p - 1, n - p);

			LeastSquares.Solve(j, new double[n], out double[,] factor);
			double[,] inverse = LeastSquares.InverseOfNormal(factor);
			Parameters = new Parameter[p];
			for (int k = 0; k < p; k++)
			{
				double se = StandardError * Math.Sqrt(inverse[k, k]);
				double t = values[k] / se;
				Parameters[k] = new Parameter { Value = values[k], StandardError = se, Statistic = t, PValue = Tails.TTwoSided(t, n - p) };
			}
		}
	}
}
