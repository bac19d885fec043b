/*
 * Sealed complex level-2 BLAS type; all behavior is inherited from ComplexBlasLevel2.
 */
using Extreme.Mathematics;

namespace Extreme.Mathematics.LinearAlgebra.Providers
{
	public sealed class SerialX86ComplexBlasLevel2 : ComplexBlasLevel2
	{
		public SerialX86ComplexBlasLevel2()
		{
		}
	}
}
