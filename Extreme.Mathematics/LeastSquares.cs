using System;

namespace Extreme.Mathematics
{
	/// <summary>Dense linear least squares by Householder QR.</summary>
	internal static class LeastSquares
	{
		/// <summary>Minimizes |a x - b| for an m by n matrix a, m &gt;= n. Returns x; r receives the n by n triangular factor.</summary>
		public static double[] Solve(double[,] a, double[] b, out double[,] r)
		{
			int m = a.GetLength(0), n = a.GetLength(1);
			// Work on [a b], so that b is reflected along with the columns of a.
			var q = new double[m, n + 1];
			for (int i = 0; i < m; i++)
			{
				for (int j = 0; j < n; j++)
					q[i, j] = a[i, j];
				q[i, n] = b[i];
			}
			for (int k = 0; k < n; k++)
			{
				double norm = 0.0;
				for (int i = k; i < m; i++)
					norm += q[i, k] * q[i, k];
				norm = Math.Sqrt(norm);
				if (norm == 0.0)
					continue;
				double alpha = q[k, k] > 0 ? -norm : norm;
				// The reflector v = column - alpha e_k, kept in column k.
				q[k, k] -= alpha;
				double vv = 0.0;
				for (int i = k; i < m; i++)
					vv += q[i, k] * q[i, k];
				for (int j = k + 1; j <= n; j++)
				{
					double s = 0.0;
					for (int i = k; i < m; i++)
						s += q[i, k] * q[i, j];
					s = 2.0 * s / vv;
					for (int i = k; i < m; i++)
						q[i, j] -= s * q[i, k];
				}
				q[k, k] = alpha;
			}
			r = new double[n, n];
			for (int i = 0; i < n; i++)
				for (int j = i; j < n; j++)
					r[i, j] = q[i, j];
			var x = new double[n];
			for (int i = n - 1; i >= 0; i--)
			{
				double s = q[i, n];
				for (int j = i + 1; j < n; j++)
					s -= r[i, j] * x[j];
				x[i] = s / r[i, i];
			}
			return x;
		}

		/// <summary>(a'a)^-1 from the triangular factor r of a.</summary>
		public static double[,] InverseOfNormal(double[,] r)
		{
			int n = r.GetLength(0);
			var ri = new double[n, n];
			for (int j = 0; j < n; j++)
			{
				ri[j, j] = 1.0 / r[j, j];
				for (int i = j - 1; i >= 0; i--)
				{
					double s = 0.0;
					for (int k = i + 1; k <= j; k++)
						s += r[i, k] * ri[k, j];
					ri[i, j] = -s / r[i, i];
				}
			}
			// (r'r)^-1 = ri ri'
			var inv = new double[n, n];
			for (int i = 0; i < n; i++)
				for (int j = 0; j < n; j++)
					for (int k = Math.Max(i, j); k < n; k++)
						inv[i, j] += ri[i, k] * ri[j, k];
			return inv;
		}
	}
}
