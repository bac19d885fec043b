/*
 * Sealed complex level-1 BLAS type; all behavior is inherited from ComplexBlasLevel1.
 */
using Extreme.Mathematics;

namespace Extreme.Mathematics.LinearAlgebra.Providers
{
	public sealed class SerialX86ComplexBlasLevel1 : ComplexBlasLevel1
	{
		public SerialX86ComplexBlasLevel1()
		{
		}
	}
}
