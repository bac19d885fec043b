using System;

namespace Extreme.Statistics
{
	/// <summary>Upper tails of the F and t distributions through the regularized incomplete beta function.</summary>
	internal static class Tails
	{
		/// <summary>P(F &gt; f) in F(d1, d2).</summary>
		public static double FUpper(double f, double d1, double d2)
		{
			return IncompleteBeta(0.5 * d2, 0.5 * d1, d2 / (d2 + d1 * f));
		}

		/// <summary>P(|T| &gt; |t|) in Student's t with df degrees of freedom.</summary>
		public static double TTwoSided(double t, double df)
		{
			return IncompleteBeta(0.5 * df, 0.5, df / (df + t * t));
		}

		/// <summary>Regularized incomplete beta I_x(a, b).</summary>
		public static double IncompleteBeta(double a, double b, double x)
		{
			if (x <= 0.0)
				return 0.0;
			if (x >= 1.0)
				return 1.0;
			double front = Math.Exp(LogGamma(a + b) - LogGamma(a) - LogGamma(b) + a * Math.Log(x) + b * Math.Log(1.0 - x));
			// The continued fraction converges fast below the mean; use the symmetry I_x(a, b) = 1 - I_1-x(b, a) above it.
			if (x < (a + 1.0) / (a + b + 2.0))
				return front * BetaFraction(a, b, x) / a;
			return 1.0 - front * BetaFraction(b, a, 1.0 - x) / b;
		}

		// Continued fraction for I_x(a, b), evaluated by the modified Lentz method.
		private static double BetaFraction(double a, double b, double x)
		{
			const double tiny = 1e-300;
			double c = 1.0, d = 1.0 - (a + b) * x / (a + 1.0);
			d = 1.0 / (Math.Abs(d) < tiny ? tiny : d);
			double h = d;
			for (int m = 1; m <= 300; m++)
			{
				int m2 = 2 * m;
				for (int half = 0; half < 2; half++)
				{
					double coefficient = half == 0
						? m * (b - m) * x / ((a + m2 - 1.0) * (a + m2))
						: -(a + m) * (a + b + m) * x / ((a + m2) * (a + m2 + 1.0));
					d = 1.0 + coefficient * d;
					d = 1.0 / (Math.Abs(d) < tiny ? tiny : d);
					c = 1.0 + coefficient / c;
					if (Math.Abs(c) < tiny)
						c = tiny;
					double delta = c * d;
					h *= delta;
					if (half == 1 && Math.Abs(delta - 1.0) < 1e-15)
						return h;
				}
			}
			return h;
		}

		private static readonly double[] Lanczos =
		{
			0.99999999999980993, 676.5203681218851, -1259.1392167224028, 771.32342877765313,
			-176.61502916214059, 12.507343278686905, -0.13857109526572012, 9.9843695780195716e-6, 1.5056327351493116e-7
		};

		/// <summary>ln Gamma(x) for x &gt;= 0.5, Lanczos approximation with g = 7.</summary>
		public static double LogGamma(double x)
		{
			x -= 1.0;
			double sum = Lanczos[0];
			for (int i = 1; i < Lanczos.Length; i++)
				sum += Lanczos[i] / (x + i);
			double t = x + 7.5;
			return 0.5 * Math.Log(2.0 * Math.PI) + (x + 0.5) * Math.Log(t) - t + Math.Log(sum);
		}
	}
}
