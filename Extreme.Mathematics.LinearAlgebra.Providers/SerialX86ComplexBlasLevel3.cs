/*
 * Sealed complex level-3 BLAS type; all behavior is inherited from ComplexBlasLevel3.
 */
namespace Extreme.Mathematics.LinearAlgebra.Providers
{
	public sealed class SerialX86ComplexBlasLevel3 : ComplexBlasLevel3
	{
		public SerialX86ComplexBlasLevel3()
		{
		}
	}
}
