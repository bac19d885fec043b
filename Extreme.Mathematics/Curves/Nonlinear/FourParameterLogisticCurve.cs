using System;

namespace Extreme.Mathematics.Curves.Nonlinear
{
	/// <summary>y = d + (a - d)/(1 + (x/c)^b), Parameters (a, d, c, b).</summary>
	public class FourParameterLogisticCurve : NonlinearCurve
	{
		public FourParameterLogisticCurve() : base(4)
		{
			Parameters[0] = 0.0;
			Parameters[1] = 1.0;
			Parameters[2] = 1.0;
			Parameters[3] = 1.0;
		}

		public override double ValueAt(double x)
		{
			double a = Parameters[0], d = Parameters[1], c = Parameters[2], b = Parameters[3];
			return d + (a - d) / (1.0 + Math.Pow(x / c, b));
		}

		public override double SlopeAt(double x)
		{
			double a = Parameters[0], d = Parameters[1], c = Parameters[2], b = Parameters[3];
			double t = Math.Pow(x / c, b), s = 1.0 + t;
			return -(a - d) * b * t / (x * s * s);
		}

		public override void FillPartialDerivatives(double x, GeneralVector derivatives)
		{
			double a = Parameters[0], d = Parameters[1], c = Parameters[2], b = Parameters[3];
			double t = Math.Pow(x / c, b), s = 1.0 + t;
			derivatives[0] = 1.0 / s;
			derivatives[1] = t / s;
			derivatives[2] = (a - d) * b * t / (c * s * s);
			// t ln(x/c) tends to 0 as x goes to 0
			derivatives[3] = t == 0.0 ? 0.0 : -(a - d) * t * Math.Log(x / c) / (s * s);
		}

		// a and d from the ends of the data, c where the data cross their midpoint, b = 1.
		internal override void SetStartValues(double[] x, double[] y)
		{
			int first = 0, last = 0;
			for (int i = 1; i < x.Length; i++)
			{
				if (x[i] < x[first])
					first = i;
				if (x[i] > x[last])
					last = i;
			}
			double a = y[first], d = y[last], mid = 0.5 * (a + d);
			int m = first;
			for (int i = 0; i < x.Length; i++)
				if (x[i] > 0.0 && Math.Abs(y[i] - mid) < Math.Abs(y[m] - mid))
					m = i;
			Parameters[0] = a;
			Parameters[1] = d;
			Parameters[2] = x[m] > 0.0 ? x[m] : 0.5 * x[last];
			Parameters[3] = 1.0;
		}
	}
}
