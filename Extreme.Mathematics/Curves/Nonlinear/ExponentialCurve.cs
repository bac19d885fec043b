/*
 * Models y = a·exp(b·x), with a in Parameters[0] and b in Parameters[1]. The slope is b times the
 * value, and the partial derivatives are exp(b·x) for a and a·x·exp(b·x) for b.
 */
using System;

namespace Extreme.Mathematics.Curves.Nonlinear
{
	/// <summary>y = a*exp(b*x), Parameters (a, b), starting at (1, 0).</summary>
	public class ExponentialCurve : NonlinearCurve
	{
		public ExponentialCurve() : base(2)
		{
			Parameters[0] = 1.0;
		}

		public override double ValueAt(double x)
		{
			return Parameters[0] * Math.Exp(Parameters[1] * x);
		}

		public override double SlopeAt(double x)
		{
			return Parameters[1] * ValueAt(x);
		}

		public override void FillPartialDerivatives(double x, GeneralVector derivatives)
		{
			double e = Math.Exp(Parameters[1] * x);
			derivatives[0] = e;
			derivatives[1] = Parameters[0] * x * e;
		}
	}
}
